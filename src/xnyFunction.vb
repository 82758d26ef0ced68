''' <summary>
''' A function of n variables given on a grid (one axis array per variable) and read by
''' multilinear interpolation, extrapolating linearly outside the grid. The values are held flat
''' with the first axis innermost, as pipeline tables store them.
''' </summary>
Public Class xnyFunction

    Private m_Boundaries()() As Double
    Private m_Values() As Double

    ''' <summary>
    ''' Axis values of each variable.
    ''' </summary>
    Public ReadOnly Property Boundaries As Double()()
        Get
            Return m_Boundaries
        End Get
    End Property

    Public Sub LoadData(ByVal AxisValues()() As Double, ByVal Values() As Double)
        m_Boundaries = AxisValues
        m_Values = Values
    End Sub

    ''' <summary>
    ''' Returns the partial derivatives with respect to each variable followed by the value, so
    ''' the value is the element after the last derivative.
    ''' </summary>
    Public Function f(ByVal x() As Double) As Double()
        Dim n As Integer = m_Boundaries.Length
        Dim Lower(n - 1) As Integer, t(n - 1), Width(n - 1) As Double, Stride(n - 1) As Integer
        Dim s As Integer = 1
        For d As Integer = 0 To n - 1
            Dim Axis() As Double = m_Boundaries(d)
            Stride(d) = s
            s *= Axis.Length
            If Axis.Length < 2 Then
                Lower(d) = 0 : t(d) = 0 : Width(d) = 0
            Else
                Dim i As Integer = 0
                Do While i < Axis.Length - 2 AndAlso x(d) > Axis(i + 1)
                    i += 1
                Loop
                Lower(d) = i
                Width(d) = Axis(i + 1) - Axis(i)
                If Width(d) <> 0 Then t(d) = (x(d) - Axis(i)) / Width(d) Else t(d) = 0
            End If
        Next
        Dim Result(n) As Double
        For Corner As Integer = 0 To (1 << n) - 1
            Dim Index As Integer = 0, Weight As Double = 1, Skip As Boolean = False
            Dim Factor(n - 1) As Double
            For d As Integer = 0 To n - 1
                Dim Upper As Boolean = ((Corner >> d) And 1) = 1
                If Upper AndAlso m_Boundaries(d).Length < 2 Then Skip = True : Exit For
                Index += (Lower(d) + If(Upper, 1, 0)) * Stride(d)
                Factor(d) = If(Upper, t(d), 1 - t(d))
                Weight *= Factor(d)
            Next
            If Skip Then Continue For
            Dim v As Double = m_Values(Index)
            Result(n) += Weight * v
            For d As Integer = 0 To n - 1
                If Width(d) = 0 Then Continue For
                Dim Others As Double = 1
                For e As Integer = 0 To n - 1
                    If e <> d Then Others *= Factor(e)
                Next
                Result(d) += If(((Corner >> d) And 1) = 1, 1, -1) * Others * v / Width(d)
            Next
        Next
        Return Result
    End Function

    Public Sub Delete()
        m_Boundaries = Nothing
        m_Values = Nothing
    End Sub

End Class
