''' <summary>
''' Mole fractions of the gas of a reservoir (C1 to C7+, CO2, N2, H2S, and the rest as Other) and
''' its specific gravity. The second index of each value is the composition point, 0 being the
''' initial composition.
''' </summary>
Public Class GasComposition

    ''' <summary>
    ''' Each point is an array of NUMBER_OF_VALUES doubles indexed by these slots. Other is not
    ''' stored but worked out from slots 1 to 10.
    ''' </summary>
    Private Const NUMBER_OF_VALUES As Integer = 11 ' 0 = specific gravity, 1-7 = C1-C7, 8 = CO2, 9 = N2, 10 = H2S
    Private ReadOnly m_Points As New List(Of Double())
    Private m_Parent As ReservoirProperties

    Public Sub New(ByVal Parent As ReservoirProperties)
        m_Parent = Parent
    End Sub

    ''' <summary>
    ''' Grows the list with zero-filled points up to Index, so a getter on a point never set returns
    ''' 0 and also enlarges the list. For example, with Count 1 and Index 3, points 1, 2 and 3 are
    ''' added. A negative Index adds nothing, and the list lookup then throws.
    ''' </summary>
    Private Function Point(ByVal Index As Integer) As Double()
        Do While m_Points.Count <= Index
            m_Points.Add(New Double(NUMBER_OF_VALUES - 1) {})
        Loop
        Return m_Points(Index)
    End Function

    ''' <summary>
    ''' Mole fraction of hydrocarbon component C1 to C7 (iPhase 1 to 7).
    ''' </summary>
    Default Public Property Fraction(ByVal iPhase As Integer, Optional ByVal Index As Integer = 0) As Double
        Get
            ' iPhase is not limited to 1 to 7. It is any slot 0 to 10, so 0 reads the specific
            ' gravity and 8 reads CO2. Anything outside 0 to 10 throws IndexOutOfRangeException.
            Return Point(Index)(iPhase)
        End Get
        Set(value As Double)
            Point(Index)(iPhase) = value
        End Set
    End Property
    Public Property Ci(ByVal iPhase As Integer, Optional ByVal Index As Integer = 0) As Double
        Get
            Return Fraction(iPhase, Index)
        End Get
        Set(value As Double)
            Fraction(iPhase, Index) = value
        End Set
    End Property
    Public Property C1(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Fraction(1, Index)
        End Get
        Set(value As Double)
            Fraction(1, Index) = value
        End Set
    End Property
    Public Property C2(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Fraction(2, Index)
        End Get
        Set(value As Double)
            Fraction(2, Index) = value
        End Set
    End Property
    Public Property C3(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Fraction(3, Index)
        End Get
        Set(value As Double)
            Fraction(3, Index) = value
        End Set
    End Property
    Public Property C4(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Fraction(4, Index)
        End Get
        Set(value As Double)
            Fraction(4, Index) = value
        End Set
    End Property
    Public Property C5(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Fraction(5, Index)
        End Get
        Set(value As Double)
            Fraction(5, Index) = value
        End Set
    End Property
    Public Property C6(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Fraction(6, Index)
        End Get
        Set(value As Double)
            Fraction(6, Index) = value
        End Set
    End Property
    Public Property C7(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Fraction(7, Index)
        End Get
        Set(value As Double)
            Fraction(7, Index) = value
        End Set
    End Property
    ''' <summary>
    ''' CO2, N2 and H2S go straight to slots 8, 9 and 10 of the point, the same slots Fraction
    ''' reaches with those numbers.
    ''' </summary>
    Public Property CO2(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Point(Index)(8)
        End Get
        Set(value As Double)
            Point(Index)(8) = value
        End Set
    End Property
    Public Property N2(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Point(Index)(9)
        End Get
        Set(value As Double)
            Point(Index)(9) = value
        End Set
    End Property
    Public Property H2S(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Point(Index)(10)
        End Get
        Set(value As Double)
            Point(Index)(10) = value
        End Set
    End Property
    ''' <summary>
    ''' What the listed components leave of 1 (never below 0).
    ''' </summary>
    Public ReadOnly Property Other(Optional ByVal Index As Integer = 0) As Double
        Get
            ' The sum starts at slot 1, so the specific gravity in slot 0 is left out.
            Dim Sum As Double = 0
            For i As Integer = 1 To NUMBER_OF_VALUES - 1
                Sum += Point(Index)(i)
            Next
            ' For example, C1 0.85, C2 0.05, CO2 0.02 and N2 0.03 sum to 0.95, which gives 0.05. A
            ' sum of 1.1 gives 0 rather than -0.1.
            Return Math.Max(0, 1 - Sum)
        End Get
    End Property
    Public Property SpecificGravity(Optional ByVal Index As Integer = 0) As Double
        Get
            Return Point(Index)(0)
        End Get
        Set(value As Double)
            Point(Index)(0) = value
        End Set
    End Property

    ''' <summary>
    ''' After Clear, any later read or write re-creates zeroed points from index 0. The parent
    ''' reference is dropped.
    ''' </summary>
    Public Sub Delete()
        m_Points.Clear()
        m_Parent = Nothing
    End Sub

End Class
