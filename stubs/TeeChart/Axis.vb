' Stand-in for Steema TeeChart (Steema.TeeChart axes): ranges computed from the series data when
' Automatic, linear, logarithmic and date scales, value/pixel conversion and axis painting.
' Written from the FUTURE callers; not the vendor's code.
Imports System.Drawing
Imports Steema.TeeChart.Drawing
Imports Steema.TeeChart.Styles

Namespace Steema.TeeChart

    Public Class AxisTitle
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class AxisLabels
        Public Property Angle As Integer
        ''' <summary>Minimum gap between labels, in percent of the label size.</summary>
        Public Property Separation As Integer = 10
        Public Property DateTimeFormat As String = ""
        Public Property ValueFormat As String = "#,##0.###"
        ''' <summary>
        ''' Exponent is never read in this stub, so labels are never drawn with superscript
        ''' exponents as TeeChart does when it is set.
        ''' </summary>
        Public Property Exponent As Boolean
    End Class

    Public Class Axis
        Friend ReadOnly Chart As Chart
        Friend ReadOnly Horizontal As Boolean
        Friend ReadOnly OtherSide As Boolean
        ''' <summary>Pixel span of the axis (left to right, or top to bottom) and its x or y.</summary>
        Friend StartPos, EndPos, Position As Integer

        Private m_Min As Double, m_Max As Double = 1
        Public Property AutomaticMinimum As Boolean = True
        Public Property AutomaticMaximum As Boolean = True
        Public Property Logarithmic As Boolean
        Public Property LogarithmicBase As Double = 10
        Public Property Increment As Double
        Public Property MinAxisIncrement As Double
        Public Property MinorTickCount As Integer = 3
        Public Property Visible As Boolean = True
        Public ReadOnly Property Title As New AxisTitle()
        Public ReadOnly Property Labels As New AxisLabels()
        Public ReadOnly Property Grid As New ChartPen(Color.FromArgb(220, 220, 220))
        Public ReadOnly Property MinorGrid As New ChartPen(Color.FromArgb(235, 235, 235)) With {.Visible = False}

        ''' <summary>A custom axis: vertical when horizontal is False, on the right when otherSide.</summary>
        Public Sub New(horizontal As Boolean, otherSide As Boolean, c As Chart)
            Me.Horizontal = horizontal
            Me.OtherSide = otherSide
            Chart = c
        End Sub

        Public Property Automatic As Boolean
            Get
                Return AutomaticMinimum AndAlso AutomaticMaximum
            End Get
            Set(value As Boolean)
                AutomaticMinimum = value
                AutomaticMaximum = value
            End Set
        End Property

        Public Property Minimum As Double
            Get
                Return If(AutomaticMinimum, DataRange().Item1, m_Min)
            End Get
            Set(value As Double)
                m_Min = value
                AutomaticMinimum = False
                Chart?.Invalidate()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return If(AutomaticMaximum, DataRange().Item2, m_Max)
            End Get
            Set(value As Double)
                m_Max = value
                AutomaticMaximum = False
                Chart?.Invalidate()
            End Set
        End Property

        ''' <summary>True when a visible series on this axis holds dates.</summary>
        Public ReadOnly Property IsDateTime As Boolean
            Get
                For Each s In AxisSeries()
                    If If(Horizontal, s.XValues.DateTime, s.YValues.DateTime) Then Return True
                Next
                Return False
            End Get
        End Property

        ''' <summary>The plot area the axis spans.</summary>
        Public Function AxisRect() As Rectangle
            Return Chart.PlotRect
        End Function

        Friend Function AxisSeries() As List(Of Series)
            Dim result As New List(Of Series)
            If Chart Is Nothing Then Return result
            For Each s In Chart.Series
                If s.Visible AndAlso If(Horizontal, s.GetHorizAxis(), s.GetVertAxis()) Is Me Then result.Add(s)
            Next
            Return result
        End Function

        Private m_Range As Tuple(Of Double, Double)
        Private m_RangeKey As String
        Private m_DrawnRange As Tuple(Of Double, Double)

        ''' <summary>Forgets the cached range, after the data changed.</summary>
        Friend Sub ResetRange()
            m_Range = Nothing
        End Sub

        ''' <summary>The range in use, cached until the data or the settings change.</summary>
        Private Function DataRange() As Tuple(Of Double, Double)
            Dim key = String.Join("|", AutomaticMinimum, AutomaticMaximum, Logarithmic, LogarithmicBase, m_Min, m_Max)
            If m_Range Is Nothing OrElse key <> m_RangeKey Then
                m_Range = ComputeRange()
                m_RangeKey = key
            End If
            Return m_Range
        End Function

        ''' <summary>Smallest and largest plottable value of the visible series, widened when equal.</summary>
        Private Function ComputeRange() As Tuple(Of Double, Double)
            Dim lo = Double.MaxValue, hi = Double.MinValue
            For Each s In AxisSeries()
                Dim vals = If(Horizontal, s.XValues, s.YValues)
                For i = 0 To s.Count - 1
                    If s.IsPlottable(i) Then lo = Math.Min(lo, vals(i)) : hi = Math.Max(hi, vals(i))
                Next
            Next
            If Not AutomaticMinimum Then lo = m_Min
            If Not AutomaticMaximum Then hi = m_Max
            If Logarithmic AndAlso hi <= 0 Then Return Tuple.Create(1.0, 10.0)
            If Logarithmic AndAlso lo <= 0 Then lo = hi / 1000
            If lo > hi Then
                If Logarithmic Then Return Tuple.Create(1.0, 10.0)
                Return Tuple.Create(0.0, 1.0)
            End If
            If lo = hi Then
                If Logarithmic Then Return Tuple.Create(lo / LogarithmicBase, hi * LogarithmicBase)
                Dim d = If(lo = 0, 1, Math.Abs(lo) * 0.1)
                Return Tuple.Create(lo - d, hi + d)
            End If
            Return Tuple.Create(lo, hi)
        End Function

        Private Function Scale(v As Double) As Double
            If Logarithmic Then Return If(v > 0, Math.Log(v, LogarithmicBase), Double.NaN)
            Return v
        End Function

        ''' <summary>Pixel position of a value.</summary>
        Public Function CalcPosValue(value As Double) As Double
            Dim r = DataRange()
            Dim a = Scale(r.Item1), b = Scale(r.Item2), v = Scale(value)
            If Double.IsNaN(v) Then v = a
            Dim f = If(b = a, 0, (v - a) / (b - a))
            If Horizontal Then Return StartPos + f * (EndPos - StartPos)
            Return EndPos - f * (EndPos - StartPos)
        End Function

        ''' <summary>Value at a pixel position.</summary>
        Public Function CalcPosPoint(pos As Integer) As Double
            ' A pixel means the value shown there, so the range last painted is used: data changed
            ' during a drag must not rescale the mouse before the chart is repainted.
            Dim r = If(m_DrawnRange, DataRange())
            Dim a = Scale(r.Item1), b = Scale(r.Item2)
            Dim len = Math.Max(EndPos - StartPos, 1)
            Dim f = If(Horizontal, (pos - StartPos) / len, (EndPos - pos) / len)
            Dim v = a + f * (b - a)
            Return If(Logarithmic, Math.Pow(LogarithmicBase, v), v)
        End Function

        ''' <summary>Major tick values (Item1) and minor ones (Item2).</summary>
        Friend Function Ticks() As Tuple(Of List(Of Double), List(Of Double))
            Dim major As New List(Of Double), minor As New List(Of Double)
            Dim r = DataRange()
            Dim lo = r.Item1, hi = r.Item2
            Dim len = Math.Max(Math.Abs(EndPos - StartPos), 20)
            If Logarithmic Then
                Dim b = LogarithmicBase
                For n = Math.Floor(Math.Log(lo, b)) To Math.Ceiling(Math.Log(hi, b))
                    Dim p = Math.Pow(b, n)
                    If p >= lo * 0.999999 AndAlso p <= hi * 1.000001 Then major.Add(p)
                    ' MinorTickCount only switches minor ticks on or off here, and only for
                    ' logarithmic axes, where the count of minor ticks comes from the base
                    ' instead. Linear and date axes get no minor ticks, so their MinorGrid stays
                    ' empty. TeeChart instead places MinorTickCount minor ticks between each pair
                    ' of major ticks.
                    If MinorTickCount > 0 Then
                        For k = 2 To CInt(b) - 1
                            If k * p > lo AndAlso k * p < hi Then minor.Add(k * p)
                        Next
                    End If
                Next
                Return Tuple.Create(major, minor)
            End If
            Dim spacing = If(Horizontal AndAlso Labels.Angle = 0, 90, 32) * (1 + Labels.Separation / 100.0)
            Dim wanted = Math.Max(1, len / spacing)
            If IsDateTime AndAlso Horizontal Then
                DateTicks(lo, hi, (hi - lo) / wanted, major)
                Return Tuple.Create(major, minor)
            End If
            Dim stp = NiceStep((hi - lo) / wanted)
            If Increment > stp Then stp = Increment
            If MinAxisIncrement > stp Then stp = MinAxisIncrement
            Dim v = Math.Ceiling(lo / stp - 0.000001) * stp
            While v <= hi + stp * 0.000001 AndAlso major.Count < 1000
                major.Add(If(Math.Abs(v) < stp * 0.000001, 0, v))
                v += stp
            End While
            Return Tuple.Create(major, minor)
        End Function

        Private Shared Function NiceStep(raw As Double) As Double
            If raw <= 0 OrElse Double.IsNaN(raw) Then Return 1
            Dim p = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            For Each m In {1.0, 2.0, 5.0, 10.0}
                If m * p >= raw Then Return m * p
            Next
            Return 10 * p
        End Function

        ''' <summary>Date ticks: whole days below a month, month starts above.</summary>
        Private Sub DateTicks(lo As Double, hi As Double, rawDays As Double, result As List(Of Double))
            If Increment > rawDays Then rawDays = Increment
            lo = Math.Max(lo, -657434)
            hi = Math.Min(hi, 2958000)
            If lo > hi Then Return
            If rawDays < 28 Then
                Dim stp = Math.Max(1, Math.Ceiling(rawDays))
                For v = Math.Ceiling(lo / stp) * stp To hi Step stp
                    result.Add(v)
                Next
                Return
            End If
            Dim months = 1
            For Each m In {1, 2, 3, 6, 12, 24, 60, 120, 240}
                months = m
                If m * 30.4 >= rawDays Then Exit For
            Next
            Dim d0 = Date.FromOADate(lo)
            Dim d As New Date(d0.Year, 1, 1)
            Do While d.ToOADate() < lo AndAlso d.Year < 9979
                d = d.AddMonths(months)
            Loop
            While d.ToOADate() <= hi AndAlso result.Count < 1000 AndAlso d.Year < 9979
                result.Add(d.ToOADate())
                d = d.AddMonths(months)
            End While
        End Sub

        Friend Function FormatLabel(v As Double) As String
            If Horizontal AndAlso IsDateTime Then
                Return Date.FromOADate(v).ToString(If(String.IsNullOrEmpty(Labels.DateTimeFormat), "d", Labels.DateTimeFormat))
            End If
            Return v.ToString(Labels.ValueFormat)
        End Function

        ''' <summary>Pixels the labels and title need beside (or below) the axis.</summary>
        Friend Function Thickness(g As Graphics, f As Font) As Integer
            Dim size = 0
            For Each v In Ticks().Item1
                Dim sz = g.MeasureString(FormatLabel(v), f)
                size = Math.Max(size, CInt(If(Horizontal Xor Labels.Angle = 90, sz.Height, sz.Width)))
            Next
            If Not String.IsNullOrEmpty(Title.Text) AndAlso Title.Visible Then size += f.Height + 4
            Return size + 8
        End Function

        Friend Sub DrawGrid(g As Graphics, plot As Rectangle)
            Dim t = Ticks()
            DrawGridLines(g, plot, MinorGrid, t.Item2)
            DrawGridLines(g, plot, Grid, t.Item1)
        End Sub

        Private Sub DrawGridLines(g As Graphics, plot As Rectangle, pen As ChartPen, values As List(Of Double))
            If Not pen.Visible Then Return
            Using p = pen.ToGdiPen()
                For Each v In values
                    Dim pos = CSng(CalcPosValue(v))
                    If Horizontal Then g.DrawLine(p, pos, plot.Top, pos, plot.Bottom) Else g.DrawLine(p, plot.Left, pos, plot.Right, pos)
                Next
            End Using
        End Sub

        Friend Sub DrawAxis(g As Graphics, f As Font)
            m_DrawnRange = DataRange()
            If Not Visible Then Return
            Dim farSide = Position
            Using p As New Pen(Color.Black), b As New SolidBrush(Color.Black)
                If Horizontal Then g.DrawLine(p, StartPos, Position, EndPos, Position) Else g.DrawLine(p, Position, StartPos, Position, EndPos)
                For Each v In Ticks().Item1
                    Dim pos = CSng(CalcPosValue(v))
                    Dim text = FormatLabel(v)
                    Dim sz = g.MeasureString(text, f)
                    If Horizontal Then
                        g.DrawLine(p, pos, Position, pos, Position + 4)
                        ' Only an angle of exactly 90 rotates labels in this stub; any other
                        ' non-zero angle is drawn unrotated, whereas TeeChart rotates labels by
                        ' any Angle.
                        If Labels.Angle = 90 Then
                            Dim st = g.Save()
                            g.TranslateTransform(pos - sz.Height / 2, Position + 6 + sz.Width)
                            g.RotateTransform(-90)
                            g.DrawString(text, f, b, 0, 0)
                            g.Restore(st)
                            farSide = Math.Max(farSide, CInt(Position + 6 + sz.Width))
                        Else
                            g.DrawString(text, f, b, pos - sz.Width / 2, Position + 5)
                            farSide = Math.Max(farSide, CInt(Position + 5 + sz.Height))
                        End If
                    ElseIf OtherSide Then
                        g.DrawLine(p, Position, pos, Position + 4, pos)
                        g.DrawString(text, f, b, Position + 5, pos - sz.Height / 2)
                        farSide = Math.Max(farSide, CInt(Position + 5 + sz.Width))
                    Else
                        g.DrawLine(p, Position - 4, pos, Position, pos)
                        g.DrawString(text, f, b, Position - 5 - sz.Width, pos - sz.Height / 2)
                        farSide = Math.Min(farSide, CInt(Position - 5 - sz.Width))
                    End If
                Next
                If String.IsNullOrEmpty(Title.Text) OrElse Not Title.Visible Then Return
                Dim tsz = g.MeasureString(Title.Text, f)
                Dim mid = (StartPos + EndPos) / 2.0F
                If Horizontal Then
                    g.DrawString(Title.Text, f, b, mid - tsz.Width / 2, farSide + 2)
                Else
                    Dim st = g.Save()
                    If OtherSide Then
                        g.TranslateTransform(farSide + 2 + tsz.Height, mid - tsz.Width / 2)
                        g.RotateTransform(90)
                    Else
                        g.TranslateTransform(farSide - 2 - tsz.Height, mid + tsz.Width / 2)
                        g.RotateTransform(-90)
                    End If
                    g.DrawString(Title.Text, f, b, 0, 0)
                    g.Restore(st)
                End If
            End Using
        End Sub
    End Class

    Public Class Axes
        Public ReadOnly Property Left As Axis
        Public ReadOnly Property Right As Axis
        Public ReadOnly Property Bottom As Axis
        ''' <summary>Extra axes; vertical ones on the other side stack to the right of Right.</summary>
        Public ReadOnly Property Custom As New List(Of Axis)

        Friend Sub New(c As Chart)
            Left = New Axis(False, False, c)
            Right = New Axis(False, True, c)
            Bottom = New Axis(True, False, c)
        End Sub
    End Class

End Namespace
