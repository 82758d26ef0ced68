' Stand-in for Steema TeeChart (Steema.TeeChart.Styles): series that keep their X/Y data and paint
' themselves as plain lines or point markers. Written from the FUTURE callers; not the vendor's code.
Imports System.Drawing
Imports Steema.TeeChart.Drawing

Namespace Steema.TeeChart.Styles

    ''' <summary>
    ''' A series keeps parallel X, Y, null-flag and point-colour lists, and every Add and Clear
    ''' changes all four together. Any change to colour, visibility or data asks the owning chart to
    ''' repaint. Paint draws nothing in the base class. FastLine and Line draw through PaintLine,
    ''' and CustomPoint through SeriesPointer.Draw; each point passes IsPlottable before CalcPoint
    ''' places it on the bound axes. Clicked finds the nearest point within six pixels, and
    ''' GetMarkText gives its hover text. The axis methods need Chart set first.
    ''' </summary>
    Public Enum VerticalAxis
        Left
        Right
        Both
    End Enum

    Public Enum PointerStyles
        Rectangle
        Circle
        Triangle
        DownTriangle
        Cross
        DiagCross
        Star
        Diamond
        SmallDot
        [Nothing]
        LeftTriangle
        RightTriangle
        Hexagon
    End Enum

    Public Enum TreatNullsStyle
        Skip
        DoNotPaint
    End Enum

    Public Enum MarksStyles
        Value
        XY
    End Enum

    ''' <summary>One column of values (X or Y) of a series.</summary>
    Public Class ValueList
        Friend ReadOnly Values As New List(Of Double)
        Public Property Name As String
        ''' <summary>True when the values are OLE automation dates.</summary>
        Public Property DateTime As Boolean

        Default Public Property Item(index As Integer) As Double
            Get
                Return Values(index)
            End Get
            Set(value As Double)
                Values(index) = value
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property

        Public Function First() As Double
            Return Values(0)
        End Function

        Public Function Last() As Double
            Return Values(Values.Count - 1)
        End Function

        Public Function AsDateTime(index As Integer) As Date
            Return Date.FromOADate(Values(index))
        End Function
    End Class

    Public Class SeriesMarks
        Public Property Style As MarksStyles = MarksStyles.Value
    End Class

    ''' <summary>Whether the series shows in the chart's own legend.</summary>
    Public Class SeriesLegendItem
        Public Property Visible As Boolean = True
    End Class

    Public Class GetSeriesMarkEventArgs
        Inherits EventArgs
        Public Property ValueIndex As Integer
        Public Property MarkText As String
        Public Sub New(index As Integer, text As String)
            ValueIndex = index
            MarkText = text
        End Sub
    End Class

    ''' <summary>A view on one point of a series; setting Color recolours only that point.</summary>
    Public Class SeriesPoint
        Protected ReadOnly m_Series As Series
        Protected ReadOnly m_Index As Integer
        Friend Sub New(s As Series, index As Integer)
            m_Series = s
            m_Index = index
        End Sub
        Public Property Color As Color
            Get
                Dim c = m_Series.PointColors(m_Index)
                Return If(c.IsEmpty, m_Series.Color, c)
            End Get
            Set(value As Color)
                m_Series.PointColors(m_Index) = value
                m_Series.Invalidate()
            End Set
        End Property
    End Class

    Public Class SeriesXYPoint
        Inherits SeriesPoint
        Friend Sub New(s As Series, index As Integer)
            MyBase.New(s, index)
        End Sub
        Public Property X As Double
            Get
                Return m_Series.XValues(m_Index)
            End Get
            Set(value As Double)
                m_Series.XValues(m_Index) = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return m_Series.YValues(m_Index)
            End Get
            Set(value As Double)
                m_Series.YValues(m_Index) = value
            End Set
        End Property
    End Class

    Public Class SeriesPointer
        Public Property Style As PointerStyles = PointerStyles.Rectangle
        Public Property HorizSize As Integer = 4
        Public Property VertSize As Integer = 4
        Public Property Visible As Boolean = True
        Public ReadOnly Property Pen As New ChartPen()
        Public ReadOnly Property Brush As New ChartBrush()

        ''' <summary>Draws the marker centred on (x, y) in the given colour.</summary>
        Friend Sub Draw(g As Graphics, x As Single, y As Single, fill As Color)
            If Style = PointerStyles.Nothing OrElse fill.A = 0 Then Return
            Dim w As Single = HorizSize, h As Single = VertSize
            If Style = PointerStyles.SmallDot Then w = 1 : h = 1
            Dim r As New RectangleF(x - w, y - h, 2 * w, 2 * h)
            Dim pts As PointF() = Nothing
            Using p = Pen.ToGdiPen(), b As New SolidBrush(fill)
                Select Case Style
                    Case PointerStyles.Cross, PointerStyles.Star
                        g.DrawLine(p, r.Left, y, r.Right, y) : g.DrawLine(p, x, r.Top, x, r.Bottom)
                        If Style = PointerStyles.Star Then g.DrawLine(p, r.Left, r.Top, r.Right, r.Bottom) : g.DrawLine(p, r.Left, r.Bottom, r.Right, r.Top)
                    Case PointerStyles.DiagCross
                        g.DrawLine(p, r.Left, r.Top, r.Right, r.Bottom) : g.DrawLine(p, r.Left, r.Bottom, r.Right, r.Top)
                    Case PointerStyles.Rectangle
                        g.FillRectangle(b, r) : g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                    Case PointerStyles.Triangle
                        pts = {New PointF(r.Left, r.Bottom), New PointF(r.Right, r.Bottom), New PointF(x, r.Top)}
                    Case PointerStyles.DownTriangle
                        pts = {New PointF(r.Left, r.Top), New PointF(r.Right, r.Top), New PointF(x, r.Bottom)}
                    Case PointerStyles.LeftTriangle
                        pts = {New PointF(r.Left, y), New PointF(r.Right, r.Top), New PointF(r.Right, r.Bottom)}
                    Case PointerStyles.RightTriangle
                        pts = {New PointF(r.Right, y), New PointF(r.Left, r.Top), New PointF(r.Left, r.Bottom)}
                    Case PointerStyles.Diamond
                        pts = {New PointF(r.Left, y), New PointF(x, r.Bottom), New PointF(r.Right, y), New PointF(x, r.Top)}
                    Case Else
                        ' Circle and Hexagon both end here as an ellipse; TeeChart draws Hexagon
                        ' as a six-sided shape.
                        g.FillEllipse(b, r) : g.DrawEllipse(p, r)
                End Select
                If pts IsNot Nothing Then g.FillPolygon(b, pts) : g.DrawPolygon(p, pts)
            End Using
        End Sub
    End Class

    ''' <summary>Base series: data, axes binding, nulls, marks. Paints nothing itself.</summary>
    Public Class Series
        Implements IDisposable

        Public Delegate Sub GetSeriesMarkEventHandler(sender As Series, e As GetSeriesMarkEventArgs)
        Public Event GetSeriesMark As GetSeriesMarkEventHandler

        ''' <summary>
        ''' A new series starts red here, whatever chart it joins; TeeChart gives a series added to
        ''' a chart the next colour of that chart's palette.
        ''' </summary>
        Private m_Color As Color = Color.Red
        Private m_Visible As Boolean = True
        Friend ReadOnly Nulls As New List(Of Boolean)
        Friend ReadOnly PointColors As New List(Of Color)

        Public Property Title As String = ""
        Public Property Chart As Chart
        Public Property VertAxis As VerticalAxis = VerticalAxis.Left
        Public Property CustomVertAxis As Axis
        Public ReadOnly Property XValues As New ValueList() With {.Name = "X"}
        Public ReadOnly Property YValues As New ValueList() With {.Name = "Y"}
        Public ReadOnly Property Marks As New SeriesMarks()
        Public ReadOnly Property Legend As New SeriesLegendItem()
        Public Property TreatNulls As TreatNullsStyle = TreatNullsStyle.Skip
        Public Property TreatNaNAsNull As Boolean = True
        Public Property DefaultNullValue As Double
        Public Property ValueFormat As String = "#,##0.###"
        Public Property DateTimeFormat As String = ""

        Public Sub New()
        End Sub

        Public Sub New(c As Chart)
            If c IsNot Nothing Then c.Series.Add(Me)
        End Sub

        Public Overridable Property Color As Color
            Get
                Return m_Color
            End Get
            Set(value As Color)
                m_Color = value
                Invalidate()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return XValues.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SeriesXYPoint
            Get
                Return New SeriesXYPoint(Me, index)
            End Get
        End Property

        Public Function Add(x As Double, y As Double) As Integer
            XValues.Values.Add(x)
            YValues.Values.Add(y)
            Nulls.Add(TreatNaNAsNull AndAlso Double.IsNaN(y))
            PointColors.Add(Color.Empty)
            Invalidate()
            Return Count - 1
        End Function

        ''' <summary>Adds pairs of values; with append False the old points are dropped first.</summary>
        Public Sub Add(xValues As Double(), yValues As Double(), append As Boolean)
            If Not append Then Clear()
            Dim n = Math.Min(xValues.Length, yValues.Length)
            For i = 0 To n - 1
                Add(xValues(i), yValues(i))
            Next
        End Sub

        Public Sub Add(xValues As Double(), yValues As Double())
            Add(xValues, yValues, False)
        End Sub

        Public Sub Add(dates As Date(), yValues As Double())
            Add(Array.ConvertAll(dates, Function(d) d.ToOADate), yValues, False)
            XValues.DateTime = True
        End Sub

        Public Sub Clear()
            XValues.Values.Clear()
            YValues.Values.Clear()
            Nulls.Clear()
            PointColors.Clear()
            Invalidate()
        End Sub

        Public Sub SetNull(index As Integer)
            Nulls(index) = True
        End Sub

        Public Function IsNull(index As Integer) As Boolean
            Return Nulls(index) OrElse (TreatNaNAsNull AndAlso Double.IsNaN(YValues(index)))
        End Function

        Public Function GetHorizAxis() As Axis
            ' This stub has no HorizAxis property, so every series uses the bottom axis; a
            ' TeeChart series can be bound to the top axis instead.
            Return Chart.Axes.Bottom
        End Function

        Public Function GetVertAxis() As Axis
            If CustomVertAxis IsNot Nothing Then Return CustomVertAxis
            Return If(VertAxis = VerticalAxis.Right, Chart.Axes.Right, Chart.Axes.Left)
        End Function

        Public Sub Invalidate()
            Chart?.Invalidate()
        End Sub

        ''' <summary>Text of the mark (hover tip) of one point, after GetSeriesMark handlers.</summary>
        Friend Function GetMarkText(index As Integer) As String
            Dim y = YValues(index).ToString(ValueFormat)
            Dim text As String = y
            If Marks.Style = MarksStyles.XY Then
                Dim x As String
                If XValues.DateTime Then
                    x = XValues.AsDateTime(index).ToString(If(String.IsNullOrEmpty(DateTimeFormat), "d", DateTimeFormat))
                Else
                    x = XValues(index).ToString(ValueFormat)
                End If
                text = x & " " & y
            End If
            Dim e As New GetSeriesMarkEventArgs(index, text)
            RaiseEvent GetSeriesMark(Me, e)
            Return e.MarkText
        End Function

        ''' <summary>True when point i can be placed on the series' axes.</summary>
        Friend Function IsPlottable(i As Integer) As Boolean
            If IsNull(i) Then Return False
            Dim x = XValues(i), y = YValues(i)
            If Double.IsNaN(x) OrElse Double.IsInfinity(x) OrElse Double.IsNaN(y) OrElse Double.IsInfinity(y) Then Return False
            If GetHorizAxis().Logarithmic AndAlso x <= 0 Then Return False
            If GetVertAxis().Logarithmic AndAlso y <= 0 Then Return False
            Return True
        End Function

        Friend Function CalcPoint(i As Integer) As PointF
            Return New PointF(CSng(GetHorizAxis().CalcPosValue(XValues(i))), CSng(GetVertAxis().CalcPosValue(YValues(i))))
        End Function

        ''' <summary>Index of the point within a few pixels of (x, y), or -1.</summary>
        Friend Function Clicked(x As Integer, y As Integer) As Integer
            Dim best = -1, bestD As Double = 6 * 6
            For i = 0 To Count - 1
                If Not IsPlottable(i) Then Continue For
                Dim p = CalcPoint(i)
                Dim d = (p.X - x) ^ 2 + (p.Y - y) ^ 2
                If d <= bestD Then bestD = d : best = i
            Next
            Return best
        End Function

        Friend Overridable Sub Paint(g As Graphics)
        End Sub

        ''' <summary>Joins consecutive plottable points; a null point breaks the line when
        ''' TreatNulls is DoNotPaint.</summary>
        Friend Sub PaintLine(g As Graphics, pen As ChartPen, stairs As Boolean)
            If Not pen.Visible Then Return
            Using p = pen.ToGdiPen()
                Dim have = False
                Dim last As PointF
                For i = 0 To Count - 1
                    If Not IsPlottable(i) Then
                        If TreatNulls = TreatNullsStyle.DoNotPaint Then have = False
                        Continue For
                    End If
                    Dim pt = CalcPoint(i)
                    If have Then
                        If stairs Then
                            g.DrawLine(p, last.X, last.Y, pt.X, last.Y)
                            g.DrawLine(p, pt.X, last.Y, pt.X, pt.Y)
                        Else
                            g.DrawLine(p, last, pt)
                        End If
                    End If
                    last = pt
                    have = True
                Next
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Chart?.Series.Remove(Me)
        End Sub
    End Class

    Public Class FastLine
        Inherits Series
        Public ReadOnly Property LinePen As New ChartPen()
        Public Property Stairs As Boolean

        Public Sub New()
            LinePen.Color = Color
        End Sub

        Public Sub New(c As Chart)
            MyBase.New(c)
            LinePen.Color = Color
        End Sub

        Public Overrides Property Color As Color
            Get
                Return MyBase.Color
            End Get
            Set(value As Color)
                LinePen.Color = value
                MyBase.Color = value
            End Set
        End Property

        Friend Overrides Sub Paint(g As Graphics)
            PaintLine(g, LinePen, Stairs)
        End Sub
    End Class

    ''' <summary>A series drawn as point markers.</summary>
    Public Class CustomPoint
        Inherits Series
        Public ReadOnly Property Pointer As New SeriesPointer()

        Public Sub New()
            Pointer.Brush.Color = Color
        End Sub

        Public Sub New(c As Chart)
            MyBase.New(c)
            Pointer.Brush.Color = Color
        End Sub

        Public Overrides Property Color As Color
            Get
                Return MyBase.Color
            End Get
            Set(value As Color)
                Pointer.Brush.Color = value
                MyBase.Color = value
            End Set
        End Property

        Friend Overrides Sub Paint(g As Graphics)
            If Not Pointer.Visible Then Return
            For i = 0 To Count - 1
                If Not IsPlottable(i) Then Continue For
                Dim p = CalcPoint(i)
                Dim c = PointColors(i)
                Pointer.Draw(g, p.X, p.Y, If(c.IsEmpty, Pointer.Brush.Color, c))
            Next
        End Sub
    End Class

    Public Class Points
        Inherits CustomPoint

        Public Sub New()
        End Sub

        Public Sub New(c As Chart)
            MyBase.New(c)
        End Sub
    End Class

    ''' <summary>A line through the points; its pointers are hidden unless made visible.</summary>
    Public Class Line
        Inherits CustomPoint
        Public ReadOnly Property LinePen As New ChartPen()
        Public Property Stairs As Boolean

        Public Sub New()
            Pointer.Visible = False
            LinePen.Color = Color
        End Sub

        Public Sub New(c As Chart)
            MyBase.New(c)
            Pointer.Visible = False
            LinePen.Color = Color
        End Sub

        Public Overrides Property Color As Color
            Get
                Return MyBase.Color
            End Get
            Set(value As Color)
                LinePen.Color = value
                MyBase.Color = value
            End Set
        End Property

        Friend Overrides Sub Paint(g As Graphics)
            PaintLine(g, LinePen, Stairs)
            MyBase.Paint(g)
        End Sub
    End Class

End Namespace
