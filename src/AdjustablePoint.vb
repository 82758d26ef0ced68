''' <summary>
''' Represents one draggable point on a TeeChart line, stored in function coordinates and drawn in
''' plot coordinates. The parent line supplies the function XtoYfn, the domain and range bounds, the
''' function-to-plot multipliers, and whether plot X and Y are swapped. Each point owns slot Index
''' in the parent's AdjustablePoints list and AdjustablePointsSeries, and holds its rank by function
''' X in IndexInXorder. A drag takes two steps. First, ReadPlotXandYatStartOfDragging stores each
''' point's series position. Then SetFunctionXandY on the dragged point moves all points from those
''' stored positions, keeps their X order, hands the arrays to the caller's delegate and has the
''' parent reapply its function.
''' </summary>
Public Class AdjustablePoint
    Public ParentLine As AdjustableTeeChartLine
    Private m_Index As Integer
    Public ReadOnly Property Index() As Integer
        Get
            Return m_Index
        End Get
    End Property
    ''' <summary>
    ''' Reassigns the slot, which must keep matching the point's position in both the list and the
    ''' series, since ApplyFunction and SetFunctionXandY index both by it.
    ''' </summary>
    Friend Sub SetIndex(IndexValue As Integer)
        m_Index = IndexValue
    End Sub

    Private m_IndexInXorder As Integer
    Public Property IndexInXorder() As Integer
        Get
            Return m_IndexInXorder
        End Get
        Set(value As Integer)
            m_IndexInXorder = value
        End Set
    End Property
    Public Tolerance As Double = 0.000000001

    Private m_CurrentFunctionX As Double

    ''' <summary>
    ''' The getter clamps the stored value in place: first to the domain bounds, re-evaluated on
    ''' each read, then, on a date-time axis showing function X, to between 0 and MaxDateForTeeChart
    ''' in function units. The setter stores values unclamped.
    ''' </summary>
    Public Property CurrentFunctionX() As Double
        Get
            If ParentLine.FunctionDomainLowerBound IsNot Nothing Then
                Dim LowerBound As Double = ParentLine.FunctionDomainLowerBound.Evaluate
                If m_CurrentFunctionX < LowerBound Then m_CurrentFunctionX = LowerBound
            End If
            If ParentLine.FunctionDomainUpperBound IsNot Nothing Then
                Dim UpperBound As Double = ParentLine.FunctionDomainUpperBound.Evaluate
                If m_CurrentFunctionX > UpperBound Then m_CurrentFunctionX = UpperBound
            End If
            If (ParentLine.PlotXYisFunctionYX And ParentLine.FastLine.GetVertAxis.IsDateTime) Or (Not ParentLine.PlotXYisFunctionYX And ParentLine.FastLine.GetHorizAxis.IsDateTime) Then
                Dim OADateMax As Double = FUTUREApplication.MaxDateForTeeChart.ToOADate / ParentLine.FunctionXtoPlotMultiplier
                If m_CurrentFunctionX > OADateMax Then m_CurrentFunctionX = OADateMax
                If m_CurrentFunctionX < 0 Then m_CurrentFunctionX = 0
            End If
            Return m_CurrentFunctionX
        End Get
        Set(value As Double)

            m_CurrentFunctionX = value
        End Set
    End Property
    Private m_CurrentFunctionY As Double
    Public ReadOnly Property CurrentFunctionY() As Double
        Get
            Return m_CurrentFunctionY
        End Get
    End Property
    Private m_PlotXatStartOfDragging As Double
    Private m_PlotYatStartOfDragging As Double
    Private m_SubToSetFnXandY As SubroutineToSetFunctionXandY
    Public Delegate Sub SubroutineToSetFunctionXandY(FunctionX() As Double, FunctionY() As Double, IndexOfPointBeingDragged As Integer)

    ''' <summary>
    ''' Out-of-range or NaN Y values become NullValueForYOutOfFunctionRange before scaling. For
    ''' example, X 2 with XtoYfn giving 8 and multipliers 10 and 0.5 plots at (20, 4), or at (4, 20)
    ''' when the axes are swapped.
    ''' </summary>
    Friend Sub ApplyFunction()
        Dim FunctionX As Double = CurrentFunctionX
        m_CurrentFunctionY = ParentLine.XtoYfn(FunctionX)
        If m_CurrentFunctionY > ParentLine.FunctionRangeUpperBound.Evaluate Or m_CurrentFunctionY < ParentLine.FunctionRangeLowerBound.Evaluate Or Double.IsNaN(m_CurrentFunctionY) Then
            m_CurrentFunctionY = ParentLine.NullValueForYOutOfFunctionRange
        End If
        Dim PlotX As Double
        Dim PlotY As Double
        If Not ParentLine.PlotXYisFunctionYX Then
            PlotX = FunctionX * ParentLine.FunctionXtoPlotMultiplier
            PlotY = CurrentFunctionY * ParentLine.FunctionYtoPlotMultiplier
        Else
            PlotY = FunctionX * ParentLine.FunctionXtoPlotMultiplier
            PlotX = CurrentFunctionY * ParentLine.FunctionYtoPlotMultiplier
        End If
        ParentLine.AdjustablePointsSeries.XValues(Index) = PlotX
        ParentLine.AdjustablePointsSeries.YValues(Index) = PlotY
    End Sub
    Public ReadOnly Property IsTransparent() As Boolean
        Get
            Return ParentLine.AdjustablePointsSeries.IsNull(Index)
        End Get
    End Property
    Public ReadOnly Property TeeChartPoint() As Steema.TeeChart.Styles.SeriesXYPoint
        Get
            Return ParentLine.AdjustablePointsSeries.Item(Index)
        End Get
    End Property
    ''' <summary>
    ''' Ranks after this point drop by one, so ranks 0, 1, 2, 3 with rank 1 deleted become 0, 1, 2.
    ''' Afterwards the point has no parent or delegate and cannot be used again.
    ''' </summary>
    Public Sub Delete()
        If ParentLine.AdjPointDeterminingXmin Is Me Then
            ParentLine.AdjPointDeterminingXmin = Nothing
        End If
        If ParentLine.AdjPointDeterminingXmax Is Me Then
            ParentLine.AdjPointDeterminingXmax = Nothing
        End If
        ParentLine.AdjustablePoints.Remove(Me)
        Dim adjPoint2 As AdjustablePoint
        For Each adjPoint2 In ParentLine.AdjustablePoints
            If adjPoint2.IndexInXorder > Me.IndexInXorder Then
                adjPoint2.IndexInXorder -= 1
            End If
        Next
        ParentLine.UpdateAdjustablePointsSeriesMembership()
        ParentLine = Nothing
        m_SubToSetFnXandY = Nothing
    End Sub
    Public IsSecondary As Boolean = False
    ''' <summary>
    ''' Points with greater X move up one rank, and the new point takes the lowest rank they
    ''' vacated, or the last rank if none is greater. With X values 1, 3, 5 at ranks 0, 1, 2, a new
    ''' point at 4 pushes rank 2 to 3 and takes rank 2.
    ''' </summary>
    Public Sub New(Parent As AdjustableTeeChartLine, SubToSetFnXandY As SubroutineToSetFunctionXandY, InitialFunctionX As Double)
        Dim newPoint As AdjustablePoint
        Dim MinIndexInXorderOfPointsAddedAfterMe As Integer = Integer.MaxValue
        For Each newPoint In Parent.AdjustablePoints
            If newPoint.CurrentFunctionX > InitialFunctionX Then
                If newPoint.IndexInXorder < MinIndexInXorderOfPointsAddedAfterMe Then MinIndexInXorderOfPointsAddedAfterMe = newPoint.IndexInXorder
                newPoint.IndexInXorder += 1
            End If
        Next
        ' The parent must be set before CurrentFunctionX or ApplyFunction are used, since both go
        ' through ParentLine.
        ParentLine = Parent
        ParentLine.AdjustablePoints.Add(Me)
        m_Index = ParentLine.AdjustablePoints.Count - 1
        If MinIndexInXorderOfPointsAddedAfterMe < m_Index Then
            IndexInXorder = MinIndexInXorderOfPointsAddedAfterMe
        Else
            IndexInXorder = m_Index
        End If
        m_SubToSetFnXandY = SubToSetFnXandY
        ' A placeholder reserves series slot Index so ApplyFunction can overwrite it.
        ParentLine.AdjustablePointsSeries.Add(0, 0)
        CurrentFunctionX = InitialFunctionX
        ApplyFunction()
    End Sub

    ''' <summary>
    ''' Derived from function values rather than read from the series, so it can differ from the
    ''' chart until ApplyFunction runs.
    ''' </summary>
    Public ReadOnly Property CurrentPlotX() As Double
        Get
            Dim x As Double
            If ParentLine.PlotXYisFunctionYX Then
                x = CurrentFunctionY * ParentLine.FunctionYtoPlotMultiplier()
            Else
                x = CurrentFunctionX * ParentLine.FunctionXtoPlotMultiplier()
            End If
            Return x
        End Get
    End Property
    Public ReadOnly Property CurrentPlotY() As Double
        Get
            Dim y As Double
            If ParentLine.PlotXYisFunctionYX Then
                y = CurrentFunctionX * ParentLine.FunctionXtoPlotMultiplier()
            Else
                y = CurrentFunctionY * ParentLine.FunctionYtoPlotMultiplier()
            End If
            Return y
        End Get
    End Property
    Public Sub SetFunctionXandY(Optional TranslateAllPoints As Boolean = False)
        Dim LineLength As Integer = ParentLine.AdjustablePointsSeries.Count - 1
        Dim FunctionX(LineLength) As Double
        Dim FunctionY(LineLength) As Double
        Dim PlotX(LineLength) As Double
        Dim PlotY(LineLength) As Double
        ' These flags describe the plot axes, so they follow the axis swap.
        Dim FnXisLog As Boolean = If(ParentLine.PlotXYisFunctionYX, ParentLine.FunctionY_DisplayedOnLogScale, ParentLine.FunctionX_DisplayedOnLogScale)
        Dim FnYisLog As Boolean = If(ParentLine.PlotXYisFunctionYX, ParentLine.FunctionX_DisplayedOnLogScale, ParentLine.FunctionY_DisplayedOnLogScale)
        ' The dragged point's position is read from the series as it stands now. Every other point
        ' starts from its stored start position, so that must have been captured for all points
        ' first.
        PlotX(Me.Index) = ParentLine.AdjustablePointsSeries.XValues(Me.Index)
        PlotY(Me.Index) = ParentLine.AdjustablePointsSeries.YValues(Me.Index)
        Dim PlotXdragAmount As Double
        Dim PlotYdragAmount As Double
        ' Linear axes use a difference and log axes a ratio. Dragged from X 10 to 13, another
        ' point at 20 goes to 23; on a log axis, 10 to 20 gives ratio 2, so 5 goes to 10. Without
        ' TranslateAllPoints, the identity amounts 0 and 1 return the others to their starts.
        If TranslateAllPoints = True Then
            If FnXisLog = False Then
                PlotXdragAmount = ParentLine.AdjustablePointsSeries.XValues(Me.Index) - PlotXatStartOfDragging
            Else
                PlotXdragAmount = ParentLine.AdjustablePointsSeries.XValues(Me.Index) / PlotXatStartOfDragging
            End If
            If FnYisLog = False Then
                PlotYdragAmount = ParentLine.AdjustablePointsSeries.YValues(Me.Index) - PlotYatStartOfDragging
            Else
                PlotYdragAmount = ParentLine.AdjustablePointsSeries.YValues(Me.Index) / PlotYatStartOfDragging
            End If
        Else
            If FnXisLog = False Then
                PlotXdragAmount = 0
            Else
                PlotXdragAmount = 1
            End If
            If FnYisLog = False Then
                PlotYdragAmount = 0
            Else
                PlotYdragAmount = 1
            End If
        End If
        Dim i As Integer
        For i = 0 To LineLength
            If i <> Me.Index Then
                If FnXisLog = False Then
                    PlotX(i) = ParentLine.AdjustablePoints(i).PlotXatStartOfDragging + PlotXdragAmount
                Else
                    PlotX(i) = ParentLine.AdjustablePoints(i).PlotXatStartOfDragging * PlotXdragAmount
                End If
                If FnYisLog = False Then
                    PlotY(i) = ParentLine.AdjustablePoints(i).PlotYatStartOfDragging + PlotYdragAmount
                Else
                    PlotY(i) = ParentLine.AdjustablePoints(i).PlotYatStartOfDragging * PlotYdragAmount
                End If
            End If
        Next i
        ' A point ranked before the dragged one may not lie past it along the axis showing
        ' function X, and one ranked after may not lie before it. Any violator is placed exactly
        ' on the dragged point, then divided back into function units.
        If ParentLine.PlotXYisFunctionYX = False Then
            For i = 0 To LineLength
                If ParentLine.AdjustablePoints(i).IndexInXorder < IndexInXorder Then
                    If PlotX(i) > PlotX(Me.Index) Then
                        PlotX(i) = PlotX(Me.Index)
                        PlotY(i) = PlotY(Me.Index)
                    End If
                ElseIf PlotX(i) < PlotX(Me.Index) Then
                    PlotX(i) = PlotX(Me.Index)
                    PlotY(i) = PlotY(Me.Index)
                End If
                FunctionX(i) = PlotX(i) / ParentLine.FunctionXtoPlotMultiplier
                FunctionY(i) = PlotY(i) / ParentLine.FunctionYtoPlotMultiplier
            Next
        Else
            For i = 0 To LineLength
                If ParentLine.AdjustablePoints(i).IndexInXorder < IndexInXorder Then
                    If PlotY(i) > PlotY(Me.Index) Then
                        PlotX(i) = PlotX(Me.Index)
                        PlotY(i) = PlotY(Me.Index)
                    End If
                ElseIf PlotY(i) < PlotY(Me.Index) Then
                    PlotX(i) = PlotX(Me.Index)
                    PlotY(i) = PlotY(Me.Index)
                End If
                FunctionX(i) = PlotY(i) / ParentLine.FunctionXtoPlotMultiplier
                FunctionY(i) = PlotX(i) / ParentLine.FunctionYtoPlotMultiplier
            Next
        End If
        ' Only X is stored back in each point, because Y is recomputed from the function. Xmaximum
        ' and Xminimum only ever widen.
        For i = 0 To ParentLine.AdjustablePoints.Count - 1
            ParentLine.AdjustablePoints(i).CurrentFunctionX = FunctionX(i)
        Next
        If CurrentFunctionX > ParentLine.Xmaximum Then
            ParentLine.Xmaximum = CurrentFunctionX
        End If
        If CurrentFunctionX < ParentLine.Xminimum Then
            ParentLine.Xminimum = CurrentFunctionX
        End If
        m_SubToSetFnXandY(FunctionX, FunctionY, Me.Index)
        ParentLine.ApplyFunction()
    End Sub
    Public Sub MoveToMidOfBracketingPoints()
        ' Moves only when both bracketing points exist: points at X 2 and 6 put this one at 4.
        Dim BracketingPoints() As AdjustablePoint = ParentLine.GetBracketingPrimaryAdjPoints(CurrentPlotX())
        If Not BracketingPoints(0) Is Nothing And Not BracketingPoints(1) Is Nothing Then
            CurrentFunctionX = (BracketingPoints(0).CurrentFunctionX + BracketingPoints(1).CurrentFunctionX) * 0.5
            ApplyFunction()
        End If
    End Sub

    Friend Sub ReadPlotXandYatStartOfDragging()
        With ParentLine.AdjustablePointsSeries
            m_PlotXatStartOfDragging = .XValues(Me.Index)
            m_PlotYatStartOfDragging = .YValues(Me.Index)
        End With
    End Sub
    Public ReadOnly Property PlotXatStartOfDragging() As Double
        Get
            Return m_PlotXatStartOfDragging
        End Get
    End Property
    Public ReadOnly Property PlotYatStartOfDragging() As Double
        Get
            Return m_PlotYatStartOfDragging
        End Get
    End Property

    ''' <summary>
    ''' Calls ApplyFunction first, so reading this property rewrites the series entry. The lower
    ''' vertical limit is 0.1 when that axis is automatic and logarithmic, and the axis minimum
    ''' otherwise.
    ''' </summary>
    Public ReadOnly Property IsWithinVisableAreaOnChart() As Boolean
        Get
            ApplyFunction()
            With ParentLine.AdjustablePointsSeries.GetHorizAxis
                If CurrentPlotX > .Maximum() Then
                    Return False
                ElseIf CurrentPlotX < .Minimum() Then
                    Return False
                End If
            End With
            With ParentLine.AdjustablePointsSeries.GetVertAxis
                If CurrentPlotY > .Maximum Then
                    Return False
                Else
                    Dim TeeChartTopIsZero As Double
                    If .Automatic = True And .Logarithmic = True Then
                        TeeChartTopIsZero = 0.1
                    Else
                        TeeChartTopIsZero = .Minimum
                    End If
                    If CurrentPlotY < TeeChartTopIsZero Then
                        Return False
                    End If
                End If
            End With
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Chooses a visible rank neighbour, previous first, and steps toward it in tenths of the gap
    ''' until visible: from X 0 toward 10 it tries 1, 2, and so on up to 10. With no visible
    ''' neighbour, nothing moves.
    ''' </summary>
    Public Sub EnsureVisible()
        If Not Me.IsWithinVisableAreaOnChart Then
            Dim SecondNearestAdjPt As AdjustablePoint
            Dim IdxInXorder As Integer = Me.IndexInXorder
            If IdxInXorder > 0 AndAlso PointAtXorder(IdxInXorder - 1).IsWithinVisableAreaOnChart Then
                SecondNearestAdjPt = PointAtXorder(IdxInXorder - 1)
            ElseIf IdxInXorder < ParentLine.AdjustablePoints.Count - 1 AndAlso PointAtXorder(IdxInXorder + 1).IsWithinVisableAreaOnChart Then
                SecondNearestAdjPt = PointAtXorder(IdxInXorder + 1)
            End If
            If SecondNearestAdjPt IsNot Nothing Then
                Dim NearInwardXD As Double = Me.CurrentFunctionX()
                For i As Integer = 1 To 10
                    Me.CurrentFunctionX = NearInwardXD + 0.1 * i * (SecondNearestAdjPt.CurrentFunctionX() - NearInwardXD)
                    If Me.IsWithinVisableAreaOnChart Then Exit For
                Next i
            End If
        End If
    End Sub
    ''' <summary>
    ''' Linear search by rank; returns Nothing when no point holds that rank.
    ''' </summary>
    Private Function PointAtXorder(Rank As Integer) As AdjustablePoint
        For Each adjPoint As AdjustablePoint In ParentLine.AdjustablePoints
            If adjPoint.IndexInXorder = Rank Then Return adjPoint
        Next
        Return Nothing
    End Function
End Class
