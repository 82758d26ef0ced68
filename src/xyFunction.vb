''' <summary>
''' A function y(x) given by points with increasing x, read by linear interpolation. Outside the
''' points the end value is held if the caller allows it, otherwise the caller's value is given.
''' </summary>
Public Class xyFunction

    Private m_X() As Double = New Double() {}
    Private m_Y() As Double = New Double() {}

    Public ReadOnly Property Count As Integer
        Get
            Return m_X.Length
        End Get
    End Property
    Public ReadOnly Property xLowerbound As Double
        Get
            If m_X.Length = 0 Then Return Double.NaN
            Return m_X(0)
        End Get
    End Property
    Public ReadOnly Property xUpperBound As Double
        Get
            If m_X.Length = 0 Then Return Double.NaN
            Return m_X(m_X.Length - 1)
        End Get
    End Property

    ''' <summary>
    ''' Loads the points from a table: column 0 is x and column 1 is y. Points are sorted by x.
    ''' </summary>
    Public Sub LoadData(ByVal XYvalues(,) As Double)
        Dim n As Integer = XYvalues.GetLength(0)
        Dim x(n - 1), y(n - 1) As Double
        For i As Integer = 0 To n - 1
            x(i) = XYvalues(i, 0)
            y(i) = XYvalues(i, 1)
        Next
        LoadData(x, y)
    End Sub
    Public Sub LoadData(ByVal xValues() As Double, ByVal yValues() As Double)
        Dim n As Integer = Math.Min(xValues.Length, yValues.Length)
        Dim Points As New List(Of KeyValuePair(Of Double, Double))
        For i As Integer = 0 To n - 1
            If Not Double.IsNaN(xValues(i)) Then Points.Add(New KeyValuePair(Of Double, Double)(xValues(i), yValues(i)))
        Next
        Points = Points.OrderBy(Function(P) P.Key).ToList
        m_X = Points.Select(Function(P) P.Key).ToArray
        m_Y = Points.Select(Function(P) P.Value).ToArray
    End Sub
    ''' <summary>
    ''' Copies another function, with x multiplied by xFactor and y by yFactor.
    ''' </summary>
    Public Sub LoadFromOtherXYfn(ByVal OtherFn As xyFunction, ByVal xFactor As Double, ByVal yFactor As Double)
        m_X = OtherFn.m_X.Select(Function(v) v * xFactor).ToArray
        m_Y = OtherFn.m_Y.Select(Function(v) v * yFactor).ToArray
    End Sub
    ''' <summary>
    ''' Loads x and y from two fields of every record of a record set (dates become OA dates). A
    ''' multiplier given as Nothing counts as 1; null values are skipped.
    ''' </summary>
    Public Sub LoadFromRecordSet(ByVal RS As Object, ByVal xFieldName As String, ByVal yFieldName As String, ByVal xMultiplier As Object, ByVal yMultiplier As Object)
        Dim xm As Double = If(xMultiplier Is Nothing, 1.0#, CDbl(xMultiplier))
        Dim ym As Double = If(yMultiplier Is Nothing, 1.0#, CDbl(yMultiplier))
        Dim x As New List(Of Double), y As New List(Of Double)
        RS.MoveFirst()
        Do While Not RS.EOF
            Dim xv As Object = RS.Fields(xFieldName).Value, yv As Object = RS.Fields(yFieldName).Value
            If Not IsDBNull(xv) AndAlso xv IsNot Nothing AndAlso Not IsDBNull(yv) AndAlso yv IsNot Nothing Then
                If TypeOf xv Is Date OrElse TypeOf xv Is String Then x.Add(RemoveDBNullsFromDate(xv).ToOADate * xm) Else x.Add(CDbl(xv) * xm)
                y.Add(CDbl(yv) * ym)
            End If
            RS.MoveNext()
        Loop
        LoadData(x.ToArray, y.ToArray)
    End Sub

    ''' <summary>
    ''' Index i of the segment (x(i), x(i+1)) holding x, or -1 below and Count - 1 above the points.
    ''' </summary>
    Private Function SegmentIndex(ByVal x As Double) As Integer
        If m_X.Length = 0 OrElse x < m_X(0) Then Return -1
        If x >= m_X(m_X.Length - 1) Then Return m_X.Length - 1
        Dim i As Integer = Array.BinarySearch(m_X, x)
        If i < 0 Then i = (Not i) - 1
        Do While i < m_X.Length - 1 AndAlso m_X(i + 1) <= x
            i += 1
        Loop
        Return i
    End Function

    Public Function f(ByVal x As Double, Optional ByVal AllowBelowLowerBound As Boolean = True, Optional ByVal AllowAboveUpperBound As Boolean = True, Optional ByVal ValueOutsideBounds As Double = Double.NaN) As Double
        Return f_Linear(x, AllowBelowLowerBound, AllowAboveUpperBound, ValueOutsideBounds)
    End Function
    Public Function f_Linear(ByVal x As Double, Optional ByVal AllowBelowLowerBound As Boolean = True, Optional ByVal AllowAboveUpperBound As Boolean = True, Optional ByVal ValueOutsideBounds As Double = Double.NaN) As Double
        If m_X.Length = 0 OrElse Double.IsNaN(x) Then Return ValueOutsideBounds
        If x < m_X(0) Then
            If AllowBelowLowerBound Then Return m_Y(0) Else Return ValueOutsideBounds
        End If
        If x > m_X(m_X.Length - 1) Then
            If AllowAboveUpperBound Then Return m_Y(m_Y.Length - 1) Else Return ValueOutsideBounds
        End If
        Dim i As Integer = SegmentIndex(x)
        If i >= m_X.Length - 1 Then Return m_Y(m_Y.Length - 1)
        Dim dx As Double = m_X(i + 1) - m_X(i)
        If dx = 0 Then Return m_Y(i + 1)
        Return m_Y(i) + (m_Y(i + 1) - m_Y(i)) * (x - m_X(i)) / dx
    End Function
    ''' <summary>
    ''' x at which the function takes the value y, searching the points in order.
    ''' </summary>
    Public Function InvF(ByVal y As Double, Optional ByVal AllowBelowLowerBound As Boolean = True, Optional ByVal AllowAboveUpperBound As Boolean = True) As Double
        Dim n As Integer = m_Y.Length
        If n = 0 Then Return Double.NaN
        If n = 1 Then Return m_X(0)
        Dim Increasing As Boolean = m_Y(n - 1) >= m_Y(0)
        If (Increasing AndAlso y < m_Y(0)) OrElse (Not Increasing AndAlso y > m_Y(0)) Then
            If AllowBelowLowerBound Then Return m_X(0) Else Return Double.NaN
        End If
        For i As Integer = 0 To n - 2
            Dim y1 As Double = m_Y(i), y2 As Double = m_Y(i + 1)
            If (y >= Math.Min(y1, y2) AndAlso y <= Math.Max(y1, y2)) Then
                If y2 = y1 Then Return m_X(i)
                Return m_X(i) + (m_X(i + 1) - m_X(i)) * (y - y1) / (y2 - y1)
            End If
        Next
        If AllowAboveUpperBound Then Return m_X(n - 1) Else Return Double.NaN
    End Function
    ''' <summary>
    ''' Slope of the segment holding x (the end segments outside the points).
    ''' </summary>
    Public Function dF(ByVal x As Double) As Double
        If m_X.Length < 2 Then Return 0
        Dim i As Integer = Math.Min(Math.Max(SegmentIndex(x), 0), m_X.Length - 2)
        Dim dx As Double = m_X(i + 1) - m_X(i)
        If dx = 0 Then Return 0
        Return (m_Y(i + 1) - m_Y(i)) / dx
    End Function
    ''' <summary>
    ''' Slope at x of the parabola through the three points nearest x.
    ''' </summary>
    Public Function dF_Quadratic(ByVal x As Double) As Double
        Dim n As Integer = m_X.Length
        If n < 3 Then Return dF(x)
        Dim i As Integer = Math.Min(Math.Max(SegmentIndex(x), 0), n - 2)
        If i + 2 > n - 1 Then i = n - 3
        If i > 0 AndAlso Math.Abs(x - m_X(i)) < Math.Abs(m_X(i + 1) - x) Then i -= 1
        Dim x0 As Double = m_X(i), x1 As Double = m_X(i + 1), x2 As Double = m_X(i + 2)
        Dim y0 As Double = m_Y(i), y1 As Double = m_Y(i + 1), y2 As Double = m_Y(i + 2)
        If x0 = x1 OrElse x1 = x2 OrElse x0 = x2 Then Return dF(x)
        ' Derivative of the Lagrange parabola through the three points.
        Return y0 * (2 * x - x1 - x2) / ((x0 - x1) * (x0 - x2)) + y1 * (2 * x - x0 - x2) / ((x1 - x0) * (x1 - x2)) + y2 * (2 * x - x0 - x1) / ((x2 - x0) * (x2 - x1))
    End Function

    Public Sub Delete()
        m_X = New Double() {}
        m_Y = New Double() {}
    End Sub

End Class
