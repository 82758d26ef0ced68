''' <summary>
''' Stock-tank oil density of a reservoir in °API (the default property), with its specific gravity
''' and metric density. The index is the composition point, 0 being the initial one.
''' </summary>
Public Class OilComposition

    Private Const WATER_DENSITY_KG_PER_M3 As Double = 999.0
    Private ReadOnly m_API As New List(Of Double)
    Private m_Parent As ReservoirProperties

    Public Sub New(ByVal Parent As ReservoirProperties)
        m_Parent = Parent
    End Sub

    Default Public Property API(ByVal Index As Integer) As Double
        Get
            If Index < m_API.Count Then Return m_API(Index) Else Return 0
        End Get
        Set(value As Double)
            Do While m_API.Count <= Index
                m_API.Add(0)
            Loop
            m_API(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Specific gravity from °API: SG = 141.5 / (API + 131.5), e.g. 35 °API gives 0.85.
    ''' </summary>
    Public Property SpecificGravity(Optional ByVal Index As Integer = 0) As Double
        Get
            Return 141.5 / (API(Index) + 131.5)
        End Get
        Set(value As Double)
            If value > 0 Then API(Index) = 141.5 / value - 131.5
        End Set
    End Property
    Public ReadOnly Property OilDensityAtSurface_Metric(Optional ByVal Index As Integer = 0) As Double
        Get
            Return SpecificGravity(Index) * WATER_DENSITY_KG_PER_M3
        End Get
    End Property

    Public Sub Delete()
        m_API.Clear()
        m_Parent = Nothing
    End Sub

End Class
