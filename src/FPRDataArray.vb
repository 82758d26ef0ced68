''' <summary>
''' Carries the flow-pressure curve arrays for one date, flow type and calculation type of a parent
''' relation, and labels them for charting. SetDataArrays stores the eight arrays by reference. Each
''' accessor returns the stored array unchanged or, when metric is requested, a freshly scaled copy
''' made by ConvertArrayToMetric. ChartSubString and BoundarySubString build series-name pieces from
''' the flow and calculation types. ShowBoundaryPressure combines a user chart setting with those
''' types.
''' </summary>
Public Class FPRDataArray

    Private m_DatePoint As DateTime

    Private m_CalcType As String

    Private m_FlowType As FprFlowType

    Private m_parentDBFPR As DatabaseFlowPressureRelation


    Private m_JunctionPressures() As Double


    Private m_BoundaryPressures() As Double


    Private m_OilPerOpDays() As Double


    Private m_TotalGasPerOpDays() As Double


    Private m_WaterPerOpDays() As Double


    Private m_LiftGasPerOpDays() As Double


    Private m_InjWaterPerOpDays() As Double


    Private m_InjGasPerOpDays() As Double


    Public Sub New(ByVal parentDBFPR As DatabaseFlowPressureRelation, ByVal datePoint As DateTime, ByVal flowType As FprFlowType, ByVal calculationType As String)
        m_DatePoint = datePoint
        m_CalcType = calculationType
        m_FlowType = flowType
        m_parentDBFPR = parentDBFPR
    End Sub

    Public ReadOnly Property ParentDatabaseFPR As DatabaseFlowPressureRelation
        Get
            Return m_parentDBFPR
        End Get
    End Property

    Public ReadOnly Property DatePoint As DateTime
        Get
            Return m_DatePoint
        End Get
    End Property

    Public ReadOnly Property CalcType As String
        Get
            Return m_CalcType
        End Get
    End Property

    Public ReadOnly Property FlowType As FprFlowType
        Get
            Return m_FlowType
        End Get
    End Property


    ''' <summary>
    ''' True only when the user setting is on and either the flow type is Pipe, or it is Reservoir
    ''' with a calculation type other than AfterShutIns or Linear; every other flow type gives
    ''' False.
    ''' </summary>
    Friend ReadOnly Property ShowBoundaryPressure As Boolean
        Get
            Dim show As Boolean = False
            If MyFutureUserSettings.FprChart_ShowThp = True Then
                If FlowType = FprFlowType.Pipe Then
                    show = True
                ElseIf FlowType = FprFlowType.Reservoir Then
                    Select Case CalcType
                        Case "AfterShutIns", "Linear"
                            'no ... we are not interested in average reservoir pressure from these calculation types
                        Case Else
                            show = True
                    End Select
                End If
            End If
            Return show
        End Get
    End Property

    ''' <summary>
    ''' An unset suffix is Nothing and concatenates as empty, so Pipe with "VfpTable" gives "VLP",
    ''' Pipe with "Linear" gives "VLP-Linear", and Reservoir with "AfterShutIns" gives "IPR-Choked".
    ''' Other flow types use the enum name plus "-" and the calc type unless it is "VfpTable".
    ''' </summary>
    Public ReadOnly Property ChartSubString() As String
        Get
            Dim prefix As String
            Dim suffix As String
            Select Case FlowType
                Case FprFlowType.Pipe
                    prefix = "VLP"
                    Select Case CalcType
                        Case "Linear"
                            suffix = "-Linear"
                    End Select
                Case FprFlowType.Reservoir
                    prefix = "IPR"
                    Select Case CalcType
                        Case "Linear"
                            suffix = "-Linear"
                        Case "AfterShutIns"
                            suffix = "-Choked"
                    End Select
                Case Else
                    prefix = FlowType.ToString
                    If CalcType <> "VfpTable" Then suffix = "-" & CalcType
            End Select
            Return prefix & suffix
        End Get
    End Property

    ''' <summary>
    ''' Only Pipe and Reservoir get specific labels; every other flow type shares "_Boundary_".
    ''' </summary>
    Public ReadOnly Property BoundarySubString() As String
        Get
            Select Case FlowType
                Case FprFlowType.Pipe
                    Return "_THP_"
                Case FprFlowType.Reservoir
                    Return "_Reservoir_"
                Case Else
                    Return "_Boundary_"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The arrays are kept as given, not copied, so later changes by the caller show up here; any
    ''' of them may be Nothing.
    ''' </summary>
    Public Sub SetDataArrays(ByVal JunctionPressure() As Double, ByVal BoundaryPressure() As Double, ByVal OilPerOpDay() As Double,
                             ByVal TotalGasPerOpDay() As Double, ByVal WaterPerOpDay() As Double, ByVal LiftGasPerOpDay() As Double,
                             ByVal InjWaterPerOpDay() As Double, ByVal InjGasPerOpDay() As Double)
        m_JunctionPressures = JunctionPressure
        m_BoundaryPressures = BoundaryPressure
        m_OilPerOpDays = OilPerOpDay
        m_TotalGasPerOpDays = TotalGasPerOpDay
        m_WaterPerOpDays = WaterPerOpDay
        m_LiftGasPerOpDays = LiftGasPerOpDay
        m_InjWaterPerOpDays = InjWaterPerOpDay
        m_InjGasPerOpDays = InjGasPerOpDay

    End Sub

    ''' <summary>
    ''' Nothing passes through as Nothing. An empty array has upper bound -1, which gives a
    ''' zero-length result without entering the loop. Example: {100, 200} with factor 0.158987 gives
    ''' {15.8987, 31.7974}.
    ''' </summary>
    Private Function ConvertArrayToMetric(ByVal arrayToConvert() As Double, ByVal conversionFactor As Double) As Double()
        If arrayToConvert Is Nothing Then Return Nothing
        Dim n As Integer = arrayToConvert.GetUpperBound(0)
        Dim newArray(n) As Double
        For i As Integer = 0 To n
            newArray(i) = arrayToConvert(i) * conversionFactor
        Next i
        Return newArray
    End Function

    ''' <summary>
    ''' With useMetric False the stored array itself is returned, so callers must not modify it.
    ''' </summary>
    Public Function JunctionPressures(ByVal useMetric As Boolean) As Double()
        If useMetric = True Then
            Return ConvertArrayToMetric(m_JunctionPressures, 0.06894757)
        Else
            Return m_JunctionPressures
        End If
    End Function

    Public Function BoundaryPressures(ByVal useMetric As Boolean) As Double()
        If useMetric = True Then
            Return ConvertArrayToMetric(m_BoundaryPressures, 0.06894757)
        Else
            Return m_BoundaryPressures
        End If
    End Function

    ''' <summary>
    ''' Lift gas, total gas and injected gas share the same factor, so their metric values stay
    ''' comparable in TotalGasLessLiftGasPerOpDays.
    ''' </summary>
    Public Function LiftGasPerOpDays(ByVal useMetric As Boolean) As Double()
        If useMetric = True Then
            Return ConvertArrayToMetric(m_LiftGasPerOpDays, 0.02831657936)
        Else
            Return m_LiftGasPerOpDays
        End If
    End Function

    Public Function TotalGasPerOpDays(ByVal useMetric As Boolean) As Double()
        If useMetric = True Then
            Return ConvertArrayToMetric(m_TotalGasPerOpDays, 0.02831657936)
        Else
            Return m_TotalGasPerOpDays
        End If
    End Function

    ''' <summary>
    ''' Subtracts lift gas elementwise, e.g. total {5, 3} minus lift {1, 1} gives {4, 2}. If lift
    ''' gas is Nothing or has a different length, total gas is returned unchanged.
    ''' </summary>
    Public Function TotalGasLessLiftGasPerOpDays(ByVal useMetric As Boolean) As Double()
        Dim gasTotal() As Double = TotalGasPerOpDays(useMetric)
        Dim gasLift() As Double = LiftGasPerOpDays(useMetric)

        If gasLift Is Nothing Then Return gasTotal
        Dim n As Integer = gasTotal.GetUpperBound(0)
        If gasLift.GetUpperBound(0) <> n Then Return gasTotal

        Dim newArray(n) As Double
        For i As Integer = 0 To n
            newArray(i) = gasTotal(i) - gasLift(i)
        Next i
        Return newArray
    End Function

    Public Function InjGasPerOpDays(ByVal useMetric As Boolean) As Double()
        If useMetric = True Then
            Return ConvertArrayToMetric(m_InjGasPerOpDays, 0.02831657936)
        Else
            Return m_InjGasPerOpDays
        End If
    End Function


    ''' <summary>
    ''' Injected water, water and oil share one volume factor, while the pressure arrays use a
    ''' separate one.
    ''' </summary>
    Public Function InjWaterPerOpDays(ByVal useMetric As Boolean) As Double()
        If useMetric = True Then
            Return ConvertArrayToMetric(m_InjWaterPerOpDays, 0.158987)
        Else
            Return m_InjWaterPerOpDays
        End If
    End Function

    Public Function WaterPerOpDays(ByVal useMetric As Boolean) As Double()
        If useMetric = True Then
            Return ConvertArrayToMetric(m_WaterPerOpDays, 0.158987)
        Else
            Return m_WaterPerOpDays
        End If
    End Function

    Public Function OilPerOpDays(ByVal useMetric As Boolean) As Double()
        If useMetric = True Then
            Return ConvertArrayToMetric(m_OilPerOpDays, 0.158987)
        Else
            Return m_OilPerOpDays
        End If
    End Function


End Class
