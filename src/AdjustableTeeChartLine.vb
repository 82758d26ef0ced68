Imports Steema.TeeChart
Imports Steema.TeeChart.Styles

''' <summary>
''' A curve y = XtoYfn(x) drawn on a chart between Xminimum and Xmaximum, with a series of
''' AdjustablePoints on it that the user can drag to refit the function behind the curve. Function
''' values are scaled into plot units by the two multipliers, and with PlotXYisFunctionYX the
''' function's X is plotted vertically.
''' </summary>
Public Class AdjustableTeeChartLine

    Public Delegate Function XtoYfunction(X As Double) As Double

    ''' <summary>
    ''' A limit on the function's domain (X) or range (Y), in function units.
    ''' </summary>
    Public Class Bound
        Public Enum BoundTypes
            DomainLower
            DomainUpper
            RangeLower
            RangeUpper
        End Enum

        Public ReadOnly ParentLine As AdjustableTeeChartLine
        Public ReadOnly BoundType As BoundTypes
        Public Property ConstantValue As Double

        Public Sub New(Parent As AdjustableTeeChartLine, Value As Double, Type As BoundTypes)
            ParentLine = Parent
            ConstantValue = Value
            BoundType = Type
        End Sub

        Public Function Evaluate() As Double
            Return ConstantValue
        End Function
    End Class

    ''' <summary>Number of intervals the curve is sampled in between its X limits.</summary>
    Private Const NumberOfSamples As Integer = 300

    Public XtoYfn As XtoYfunction
    Public ReadOnly FastLine As Line
    Public ReadOnly AdjustablePointsSeries As Points
    Public ReadOnly AdjustablePoints As New List(Of AdjustablePoint)
    Public ReadOnly DragPoint As Tools.DragPoint
    Public Property Xminimum As Double
    Public Property Xmaximum As Double
    Public Property FunctionXtoPlotMultiplier As Double
    Public Property FunctionYtoPlotMultiplier As Double
    Public Property AdjPointDeterminingXmin As AdjustablePoint
    Public Property AdjPointDeterminingXmax As AdjustablePoint
    Public Property FunctionDomainLowerBound As Bound
    Public Property FunctionDomainUpperBound As Bound
    Public Property FunctionRangeLowerBound As Bound
    Public Property FunctionRangeUpperBound As Bound
    ''' <summary>Y given to points whose function value is NaN or outside the range bounds.</summary>
    Public Property NullValueForYOutOfFunctionRange As Double = Double.NaN
    Public Property PlotXYisFunctionYX As Boolean
    Private ReadOnly m_ParentChart As TChart

    ''' <summary>Raised after the user has dragged one of the points and the line is refitted.</summary>
    Public Event PointDragged(sender As AdjustableTeeChartLine, point As AdjustablePoint)

    Public Sub New(ParentChart As TChart, LineXtoYfn As XtoYfunction, Xmin As Double, Xmax As Double,
                   Optional FnXtoPlotMultiplier As Double = 1.0#, Optional FnYtoPlotMultiplier As Double = 1.0#)
        m_ParentChart = ParentChart
        XtoYfn = LineXtoYfn
        Xminimum = Xmin
        Xmaximum = Xmax
        FunctionXtoPlotMultiplier = FnXtoPlotMultiplier
        FunctionYtoPlotMultiplier = FnYtoPlotMultiplier
        FunctionRangeLowerBound = New Bound(Me, -1.0E+300, Bound.BoundTypes.RangeLower)
        FunctionRangeUpperBound = New Bound(Me, 1.0E+300, Bound.BoundTypes.RangeUpper)

        FastLine = New Line(ParentChart.Chart) With {.TreatNulls = TreatNullsStyle.DoNotPaint}
        FastLine.LinePen.Width = 2
        AdjustablePointsSeries = New Points(ParentChart.Chart)
        With AdjustablePointsSeries
            .Legend.Visible = False
            .Pointer.Style = PointerStyles.Circle
            .Pointer.HorizSize = 4
            .Pointer.VertSize = 4
        End With
        DragPoint = New Tools.DragPoint(ParentChart.Chart) With {.Series = AdjustablePointsSeries}
        AddHandler DragPoint.Drag, AddressOf DragPoint_Drag
        AddHandler ParentChart.MouseDown, AddressOf Chart_MouseDown
    End Sub

    Public Property Title As String
        Get
            Return FastLine.Title
        End Get
        Set(value As String)
            FastLine.Title = value
            AdjustablePointsSeries.Title = value & "_Points"
        End Set
    End Property

    ''' <summary>Whether the user can drag the points; disabled points are still shown.</summary>
    Public Property AdjustablePointsEnabled As Boolean
        Get
            Return DragPoint.Active
        End Get
        Set(value As Boolean)
            DragPoint.Active = value
        End Set
    End Property

    Public ReadOnly Property FunctionX_DisplayedOnLogScale As Boolean
        Get
            If PlotXYisFunctionYX Then Return FastLine.GetVertAxis.Logarithmic
            Return FastLine.GetHorizAxis.Logarithmic
        End Get
    End Property

    Public ReadOnly Property FunctionY_DisplayedOnLogScale As Boolean
        Get
            If PlotXYisFunctionYX Then Return FastLine.GetHorizAxis.Logarithmic
            Return FastLine.GetVertAxis.Logarithmic
        End Get
    End Property

    ''' <summary>
    ''' Recomputes the curve from the function between its X limits (the X of the limiting points
    ''' when they are set, held within the domain bounds), then moves every point onto it.
    ''' </summary>
    Public Sub ApplyFunction()
        Dim X0 As Double = If(AdjPointDeterminingXmin IsNot Nothing, AdjPointDeterminingXmin.CurrentFunctionX, Xminimum)
        Dim X1 As Double = If(AdjPointDeterminingXmax IsNot Nothing, AdjPointDeterminingXmax.CurrentFunctionX, Xmaximum)
        If FunctionDomainLowerBound IsNot Nothing Then X0 = Math.Max(X0, FunctionDomainLowerBound.Evaluate)
        If FunctionDomainUpperBound IsNot Nothing Then X1 = Math.Min(X1, FunctionDomainUpperBound.Evaluate)

        Dim Xs As New SortedSet(Of Double)
        If X1 >= X0 AndAlso Not Double.IsNaN(X0) AndAlso Not Double.IsNaN(X1) Then
            Dim Geometric As Boolean = X0 > 0 AndAlso FunctionX_DisplayedOnLogScale
            For i As Integer = 0 To NumberOfSamples
                If Geometric Then
                    Xs.Add(X0 * (X1 / X0) ^ (i / NumberOfSamples))
                Else
                    Xs.Add(X0 + (X1 - X0) * i / NumberOfSamples)
                End If
            Next
            ' The points' own X values are sampled too, so the curve passes exactly through them.
            For Each P As AdjustablePoint In AdjustablePoints
                Dim X As Double = P.CurrentFunctionX
                If X > X0 AndAlso X < X1 Then Xs.Add(X)
            Next
        End If

        Dim LowerY As Double = FunctionRangeLowerBound.Evaluate
        Dim UpperY As Double = FunctionRangeUpperBound.Evaluate
        FastLine.Clear()
        For Each X As Double In Xs
            Dim Y As Double = XtoYfn(X)
            If Y < LowerY OrElse Y > UpperY Then Y = Double.NaN
            If PlotXYisFunctionYX Then
                FastLine.Add(Y * FunctionYtoPlotMultiplier, X * FunctionXtoPlotMultiplier)
            Else
                FastLine.Add(X * FunctionXtoPlotMultiplier, Y * FunctionYtoPlotMultiplier)
            End If
        Next

        For Each P As AdjustablePoint In AdjustablePoints
            P.ApplyFunction()
        Next
        AdjustablePointsSeries.Visible = FastLine.Visible
    End Sub

    Public Sub ClearAllAdjustablePoints()
        AdjPointDeterminingXmin = Nothing
        AdjPointDeterminingXmax = Nothing
        AdjustablePoints.Clear()
        AdjustablePointsSeries.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the points series after a point was removed, so that each point's Index is again
    ''' its slot in both AdjustablePoints and the series.
    ''' </summary>
    Friend Sub UpdateAdjustablePointsSeriesMembership()
        AdjustablePointsSeries.Clear()
        For i As Integer = 0 To AdjustablePoints.Count - 1
            AdjustablePoints(i).SetIndex(i)
            AdjustablePointsSeries.Add(0, 0)
            AdjustablePoints(i).ApplyFunction()
        Next
    End Sub

    ''' <summary>
    ''' The nearest primary (not secondary) points to the left and to the right of PlotX; either
    ''' is Nothing when there is none on that side.
    ''' </summary>
    Public Function GetBracketingPrimaryAdjPoints(PlotX As Double) As AdjustablePoint()
        Dim Result(1) As AdjustablePoint
        For Each P As AdjustablePoint In AdjustablePoints
            If P.IsSecondary Then Continue For
            Dim X As Double = P.CurrentPlotX
            If X < PlotX AndAlso (Result(0) Is Nothing OrElse X > Result(0).CurrentPlotX) Then Result(0) = P
            If X > PlotX AndAlso (Result(1) Is Nothing OrElse X < Result(1).CurrentPlotX) Then Result(1) = P
        Next
        Return Result
    End Function

    Private Sub Chart_MouseDown(sender As Object, e As MouseEventArgs)
        ' A line whose series were removed from the chart no longer listens to it.
        If FastLine.Chart Is Nothing Then
            RemoveHandler m_ParentChart.MouseDown, AddressOf Chart_MouseDown
            Exit Sub
        End If
        For Each P As AdjustablePoint In AdjustablePoints
            P.ReadPlotXandYatStartOfDragging()
        Next
    End Sub

    ''' <summary>
    ''' The chart has moved point Index; the function is refitted to it (with Shift held, all
    ''' points are moved by the same amount) and secondary points keep midway between theirs.
    ''' </summary>
    Private Sub DragPoint_Drag(sender As Tools.DragPoint, Index As Integer)
        Try
            If Index >= AdjustablePoints.Count Then Return
            Dim Dragged As AdjustablePoint = AdjustablePoints(Index)
            Dragged.SetFunctionXandY(Control.ModifierKeys = Keys.Shift)
            If Not Dragged.IsSecondary Then
                For Each P As AdjustablePoint In AdjustablePoints
                    If P.IsSecondary Then P.MoveToMidOfBracketingPoints()
                Next
            End If
            RaiseEvent PointDragged(Me, Dragged)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
