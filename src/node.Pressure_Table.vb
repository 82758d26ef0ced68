Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class Node
    Partial Public Class CompressorTable_Calculation
        Inherits PressureTable_Calculation

        ' Used to retain the previous value of Gas
        Private Gas_lm As Double = Double.NaN

        ' Used to retain the previous value of THP
        Private THP_lm As Double = Double.NaN

        ''' <summary>
        ''' Maps gas rate to Bhp/Thp, the reciprocal of the compression ratio; stays unloaded if the
        ''' constructor exits early.
        ''' </summary>
        Private m_BhpThpRatioFunction As New xyFunction

        ''' <summary>
        ''' Gas rates and compression ratios are read in parallel, with N taken from the ratio
        ''' count. On any bad row an error is logged and the table is never loaded.
        ''' </summary>
        Public Sub New(ForNode As Node)
            MyBase.New(ForNode)

            Dim N As Integer

            With Node.ForecastProperties
                N = .PressureCalcCompressionRatios.Count - 1

                ' Load the Bhp/Thp ratio table into an xy structure
                Dim BhpThpRatio(0 To N) As Double
                Dim Gas(0 To N) As Double
                ' Starting at Double.MinValue lets the first rate through; the <= test rejects
                ' repeats, so 100 then 100 fails.
                Dim MaxGas As Double = Double.MinValue

                For i As Integer = 0 To N
                    Gas(i) = .PressureCalcGasRates.Item(i)

                    ' Check monotonicity in gas 
                    If Gas(i) <= MaxGas Then
                        Dim Entry As New Utilities.LogEntry With {.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Error, .AboutEntity = ForNode, .TextOfEntry = "In the compressor table, the gas rates need to be increasing.The table has not been set up."}
                        Entry.WriteAndClear()
                        Exit Sub
                    End If

                    MaxGas = Gas(i)

                    ' A ratio of 4 stores 0.25, so Bhp = 0.25 x Thp at that gas rate.
                    BhpThpRatio(i) = 1.0# / .PressureCalcCompressionRatios.Item(i)

                    If BhpThpRatio(i) <= 0.0# OrElse Double.IsInfinity(BhpThpRatio(i)) Then
                        Dim Entry As New Utilities.LogEntry With {.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Error, .AboutEntity = ForNode, .TextOfEntry = "In the compressor table, the compression ratio needs to be a positive number. The table has not been set up."}
                        Entry.WriteAndClear()
                        Exit Sub
                    End If
                Next
                ' Only reached when every row passed both checks.
                m_BhpThpRatioFunction.LoadData(Gas, BhpThpRatio)

            End With

        End Sub

        ''' <summary>
        ''' Only gas and THP matter here. E.g. ratio 4 at GasRate gives 0.25, and THP 1000 returns
        ''' 250.
        ''' </summary>
        Friend Overrides ReadOnly Property ManifoldPressure_Exact(OilRate As Double, GasRate As Double, WaterRate As Double, THP As Double, Optional LiftGasRate As Double = 0) As Double
            Get
                Return BhpThpRatioFunction.f(GasRate) * THP
            End Get
        End Property

        Private ReadOnly Property BhpThpRatioFunction As xyFunction
            Get
                Return m_BhpThpRatioFunction
            End Get
        End Property

        ''' <summary>
        ''' Tangent plane of f(Gas) x Thp at (Gas_lm, THP_lm). E.g. f 0.25, slope 0.001, Gas_lm 100,
        ''' THP_lm 1000 gives dThp 0.25, dGas 1, constant -100; at the same point 250 - 100 + 100 =
        ''' 250.
        ''' </summary>
        Friend Overrides Sub UpdateLinearConstants()
            ' Get a linear approximation to Bhp
            ' Bhp = ao + a1 x Gas + a2 x Thp 
            With Node
                ' Shut-in nodes keep their previous constants and status.
                If .ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep Then Exit Sub

                ' Use current flows 

                If m_HadInitialEstimateOfLinearisationPoint = False Then
                    ' At 1st iteration. Always get an initial estimate anyway, as we need to check for valid range for gas
                    ' You need a reasonable estimate of gas, but the same estimate of gas can be used for a wide range of Thp 

                    Gas_lm = ((BhpThpRatioFunction.xLowerbound + BhpThpRatioFunction.xUpperBound) / 2.0#)
                    ' THP starts at the bound, not at a flowing value.
                    THP_lm = .RateLimitingBoundOnThpIncorporatingParentManifoldBound
                Else
                    ' after the 1st ittn try to improve linearization
                    ' Use a weighted average between the downstream pressure and the bounding pressure for Thp
                    ' Outlet pressure is either forecast or is a default value
                    Dim P_out As Double = .OutletPressureBeyondChoke

                    ' NaN, 1 and 0 all count as no usable outlet pressure. OrElse keeps ParentNode
                    ' from being read for a head node.
                    If Double.IsNaN(P_out) Or P_out = 1 Or P_out = 0 Then

                        If .IsHeadNode OrElse Double.IsNaN(.ParentNode.ForecastProperties.ManifoldPressureLimit) Then
                            P_out = .ParentNetwork.ForecastProperties.BoundaryPressure
                        Else
                            P_out = .ParentNode.ForecastProperties.ManifoldPressureLimit
                        End If

                    End If
                    ' Blends the old point toward P_out with weight 0.4 instead of jumping, which
                    ' damps swings between iterations.
                    THP_lm = WeightedUpdate(THP_lm, P_out, 0.4)

                    ' Gas rate estimate
                    Dim G As Double = .RatesToParentCD.TotalGas * .FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier

                    ' With no positive flow the last gas point is kept; mid-range is used only if
                    ' none exists yet.
                    If G <= 0.0# Then

                        If Double.IsNaN(Gas_lm) Then
                            Gas_lm = ((BhpThpRatioFunction.xLowerbound + BhpThpRatioFunction.xUpperBound) / 2.0#)
                        End If
                    Else
                        Gas_lm = WeightedUpdate(Gas_lm, G, 0.4)
                    End If

                End If

                ' Later calls take the refinement branch.
                m_HadInitialEstimateOfLinearisationPoint = True

                Dim df_dGas As Double = BhpThpRatioFunction.dF(Gas_lm)

                m_dBhp_dThp = BhpThpRatioFunction.f(Gas_lm, True)
                m_dBhp_dGas = THP_lm * df_dGas
                m_BhpConstant = -Gas_lm * THP_lm * df_dGas

                ' Set on every pass that reaches here, so a shut-in exit leaves the previous
                ' status.
                m_Status = NodeStates.Enabled
            End With
        End Sub
    End Class

    Partial Public Class PumpTable_Calculation
        Inherits PressureTable_Calculation

        ' Used to retain the previous value of Liquid
        Private Liquid_lm As Double = Double.NaN

        ''' <summary>
        ''' Fixed at 1 because pump head depends only on liquid, so manifold pressure moves one for
        ''' one with THP.
        ''' </summary>
        Private m_dBhp_dThp As Double = 1.0#

        Private m_PressureHeadFunction As New xyFunction

        ''' <summary>
        ''' N comes from the head count and liquid rates must strictly increase. Heads get no sign
        ''' check. On a bad row the table is left unloaded.
        ''' </summary>
        Public Sub New(ForNode As Node)
            MyBase.New(ForNode)

            Dim N As Integer

            With Node.ForecastProperties
                N = .PressureCalcHeads.Count - 1

                ' Load the Bhp values into an xy structure
                Dim Bhp(0 To N) As Double
                Dim Lqd(0 To N) As Double
                Dim MaxLqd As Double = Double.MinValue

                For i As Integer = 0 To N
                    Lqd(i) = .PressureCalcLiquidRates.Item(i)

                    ' Check monotonicity in liquid 
                    If Lqd(i) <= MaxLqd Then
                        Dim Entry As New Utilities.LogEntry With {.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Error, .AboutEntity = ForNode, .TextOfEntry = "In the pump table, the liquid rates need to be increasing.The table has not been set up."}
                        Entry.WriteAndClear()
                        Exit Sub
                    End If

                    MaxLqd = Lqd(i)

                    Bhp(i) = .PressureCalcHeads.Item(i)
                Next
                m_PressureHeadFunction.LoadData(Lqd, Bhp)

            End With

        End Sub

        ''' <summary>
        ''' Liquid is oil plus water; gas and lift gas are ignored. E.g. THP 1500 with head 300
        ''' gives 1200.
        ''' </summary>
        Friend Overrides ReadOnly Property ManifoldPressure_Exact(OilRate As Double, GasRate As Double, WaterRate As Double, THP As Double, Optional LiftGasRate As Double = 0) As Double
            Get
                Return THP - PressureHeadFunction.f(OilRate + WaterRate)
            End Get
        End Property

        Private ReadOnly Property PressureHeadFunction As xyFunction
            Get
                Return m_PressureHeadFunction
            End Get
        End Property

        ''' <summary>
        ''' Tangent of -head(Liquid) at Liquid_lm. E.g. head 300, slope 0.5, Liquid_lm 1000 gives
        ''' dOil -0.5 and constant 200; at 1000, 200 - 500 = -300.
        ''' </summary>
        Friend Overrides Sub UpdateLinearConstants()

            ' Get a linear approximation to pressure head
            ' Bhp = ao + a1 x Liquid 
            With Node
                If .ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep Then Exit Sub

                If m_HadInitialEstimateOfLinearisationPoint = False Then
                    ' At 1st iteration. Always get an initial estimate anyway, as we need to check for valid range for liquid

                    Liquid_lm = ((PressureHeadFunction.xLowerbound + PressureHeadFunction.xUpperBound) / 2.0#)
                End If

                ' Liquid rate estimate
                Dim Q As Double = (.RatesToParentCD.Oil + .RatesToParentCD.Water) * .FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier

                ' Unlike the compressor, the flow update also runs on the first call, so a
                ' positive Q already shifts the mid-range start.
                If Q <= 0.0# Then

                    If Double.IsNaN(Liquid_lm) Then
                        Liquid_lm = ((PressureHeadFunction.xLowerbound + PressureHeadFunction.xUpperBound) / 2.0#)
                    End If
                Else
                    Liquid_lm = WeightedUpdate(Liquid_lm, Q, 0.4)
                End If

                m_HadInitialEstimateOfLinearisationPoint = True

                Dim df_dOil As Double = PressureHeadFunction.dF(Liquid_lm)

                Dim f As Double = PressureHeadFunction.f(Liquid_lm)

                m_dBhp_dOil = -df_dOil
                ' Oil and water share one slope because head depends only on their sum.
                m_dBhp_dWater = m_dBhp_dOil
                m_BhpConstant = -f + Liquid_lm * df_dOil

                m_Status = NodeStates.Enabled
            End With
        End Sub
    End Class

End Class
