' Stand-in for Steema TeeChart (Steema.TeeChart): the TChart control and the chart it shows. It keeps
' the series, lays out header, axes and legend, and paints each visible series as plain lines or
' points. Written from the FUTURE callers; not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Steema.TeeChart.Styles

Namespace Steema.TeeChart

    Public Interface IChart
        ReadOnly Property Chart As Chart
    End Interface

    Public Enum PanelMarginUnits
        Percent
        Pixels
    End Enum

    ''' <summary>Header or sub-header text. Setting Top or Left pins it to that position.</summary>
    Public Class Title
        Private ReadOnly m_Chart As Chart
        Private m_Text As String = ""
        Friend CustomTop As Integer = -1, CustomLeft As Integer = -1
        Public Property Visible As Boolean = True
        Friend Sub New(c As Chart)
            m_Chart = c
        End Sub
        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(value As String)
                m_Text = If(value, "")
                m_Chart.Invalidate()
            End Set
        End Property
        Public Property Top As Integer
            Get
                Return CustomTop
            End Get
            Set(value As Integer)
                CustomTop = value
                m_Chart.Invalidate()
            End Set
        End Property
        Public Property Left As Integer
            Get
                Return CustomLeft
            End Get
            Set(value As Integer)
                CustomLeft = value
                m_Chart.Invalidate()
            End Set
        End Property
    End Class

    Public Class Legend
        Public Property Visible As Boolean = True
        ''' <summary>Shows a check box per series; clicking it shows or hides the series.</summary>
        Public Property CheckBoxes As Boolean
    End Class

    Public Class ChartPanel
        Public Property MarginUnits As PanelMarginUnits = PanelMarginUnits.Percent
        Public Property MarginLeft As Double = 3
        Public Property MarginRight As Double = 3
        Public Property MarginTop As Double = 4
        Public Property MarginBottom As Double = 4
        Friend Function Px(margin As Double, size As Integer) As Integer
            Return CInt(If(MarginUnits = PanelMarginUnits.Pixels, margin, margin * size / 100))
        End Function
    End Class

    Public Class Aspect
        ''' <summary>
        ''' View3D is never read here and defaults to False, so every chart paints flat, while a new
        ''' TeeChart chart starts with View3D set to True and paints in 3D.
        ''' </summary>
        Public Property View3D As Boolean
    End Class

    ''' <summary>Series of a chart; adding one attaches it to the chart.</summary>
    Public Class SeriesCollection
        Inherits Collection(Of Series)
        Private ReadOnly m_Chart As Chart
        Friend Sub New(c As Chart)
            m_Chart = c
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            If item.Chart IsNot Nothing AndAlso item.Chart IsNot m_Chart Then item.Chart.Series.Remove(item)
            If Contains(item) Then Return
            item.Chart = m_Chart
            MyBase.InsertItem(index, item)
            m_Chart.Invalidate()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Chart = Nothing
            MyBase.RemoveItem(index)
            m_Chart.Invalidate()
        End Sub
        Protected Overrides Sub ClearItems()
            For Each s In Me
                s.Chart = Nothing
            Next
            MyBase.ClearItems()
            m_Chart.Invalidate()
        End Sub
    End Class

    ''' <summary>Base of the mouse tools attached to a chart.</summary>
    Public MustInherit Class Tool
        Protected ReadOnly m_Chart As Chart
        Public Property Active As Boolean = True
        Protected Sub New(c As Chart)
            m_Chart = c
            c.Tools.Add(Me)
        End Sub
        ''' <summary>Returns True when the tool takes the mouse down.</summary>
        Friend Overridable Function MouseDown(e As MouseEventArgs) As Boolean
            Return False
        End Function
        Friend Overridable Sub MouseMove(e As MouseEventArgs)
        End Sub
        Friend Overridable Sub MouseUp(e As MouseEventArgs)
        End Sub
    End Class

    ''' <summary>The chart model: series, axes, titles and legend, and how they are painted.</summary>
    Public Class Chart
        Public ReadOnly Property Series As SeriesCollection
        Public ReadOnly Property Axes As Axes
        Public ReadOnly Property Header As Title
        Public ReadOnly Property SubHeader As Title
        Public ReadOnly Property Legend As New Legend()
        Public ReadOnly Property Panel As New ChartPanel()
        Public ReadOnly Property Aspect As New Aspect()
        Public ReadOnly Property Tools As New List(Of Tool)
        ''' <summary>The control showing this chart.</summary>
        Public ReadOnly Property Parent As IChart
        Friend PlotRect As Rectangle
        Private ReadOnly m_LegendItems As New List(Of KeyValuePair(Of Rectangle, Series))

        Public Sub New(parent As IChart)
            Me.Parent = parent
            Series = New SeriesCollection(Me)
            Axes = New Axes(Me)
            ' The header starts with empty text in this stub, so nothing is drawn above the plot
            ' until Text is set; a new TeeChart chart shows the header text "TeeChart" by default.
            Header = New Title(Me)
            SubHeader = New Title(Me) With {.Visible = False}
        End Sub

        Friend Sub Invalidate()
            Axes.Left.ResetRange()
            Axes.Right.ResetRange()
            Axes.Bottom.ResetRange()
            For Each a In Axes.Custom
                a.ResetRange()
            Next
            TryCast(Parent, Control)?.Invalidate()
        End Sub

        Private Function VerticalAxes() As List(Of Axis)
            Dim result As New List(Of Axis) From {Axes.Left}
            If Axes.Right.AxisSeries().Count > 0 Then result.Add(Axes.Right)
            For Each a In Axes.Custom
                If Not a.Horizontal AndAlso a.AxisSeries().Count > 0 Then result.Add(a)
            Next
            Return result
        End Function

        Private Function LegendSeries() As List(Of Series)
            Dim result As New List(Of Series)
            If Not Legend.Visible Then Return result
            For Each s In Series
                If s.Legend.Visible AndAlso (s.Visible OrElse Legend.CheckBoxes) AndAlso Not String.IsNullOrEmpty(s.Title) Then result.Add(s)
            Next
            Return result
        End Function

        ''' <summary>Paints the whole chart into bounds.</summary>
        Friend Sub Draw(g As Graphics, bounds As Rectangle, f As Font)
            g.FillRectangle(Brushes.White, bounds)
            g.SmoothingMode = Global.System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            Dim top = bounds.Top + Panel.Px(Panel.MarginTop, bounds.Height)
            Dim bottom = bounds.Bottom - Panel.Px(Panel.MarginBottom, bounds.Height)
            Dim left = bounds.Left + Panel.Px(Panel.MarginLeft, bounds.Width)
            Dim right = bounds.Right - Panel.Px(Panel.MarginRight, bounds.Width)
            Using bold As New Font(f.FontFamily, f.Size + 2, FontStyle.Bold)
                If Header.Visible AndAlso Header.Text <> "" Then
                    Dim sz = g.MeasureString(Header.Text, bold, bounds.Width)
                    g.DrawString(Header.Text, bold, Brushes.Black, New RectangleF(bounds.Left, top, bounds.Width, sz.Height), New StringFormat With {.Alignment = StringAlignment.Center})
                    top += CInt(sz.Height) + 4
                End If
            End Using
            If SubHeader.Visible AndAlso SubHeader.Text <> "" AndAlso SubHeader.CustomTop < 0 Then
                Dim sz = g.MeasureString(SubHeader.Text, f, bounds.Width)
                g.DrawString(SubHeader.Text, f, Brushes.DimGray, New RectangleF(bounds.Left, top, bounds.Width, sz.Height), New StringFormat With {.Alignment = StringAlignment.Center})
                top += CInt(sz.Height) + 4
            End If
            Dim items = LegendSeries()
            Dim legendWidth = 0
            For Each s In items
                legendWidth = Math.Max(legendWidth, CInt(g.MeasureString(s.Title, f).Width) + If(Legend.CheckBoxes, 44, 30))
            Next
            right -= If(legendWidth > 0, legendWidth + 8, 0)

            ' Two passes: tick labels depend on the axis lengths, which depend on the label sizes.
            Dim vAxes = VerticalAxes()
            For pass = 1 To 2
                Dim l = left + Axes.Left.Thickness(g, f)
                Dim r = right
                For Each a In vAxes
                    If a.OtherSide Then r -= a.Thickness(g, f)
                Next
                Dim b = bottom - Axes.Bottom.Thickness(g, f)
                PlotRect = Rectangle.FromLTRB(l, top + 6, Math.Max(r, l + 10), Math.Max(b, top + 16))
                Axes.Bottom.StartPos = PlotRect.Left : Axes.Bottom.EndPos = PlotRect.Right : Axes.Bottom.Position = PlotRect.Bottom
                Dim x = PlotRect.Right
                For Each a In vAxes
                    a.StartPos = PlotRect.Top : a.EndPos = PlotRect.Bottom
                    If a.OtherSide Then a.Position = x : x += a.Thickness(g, f) Else a.Position = PlotRect.Left
                Next
            Next

            ' Only the bottom and left axes paint grid lines in this stub, so the grids of the
            ' right and custom axes never appear, unlike TeeChart, which draws the grid of each
            ' visible axis.
            Axes.Bottom.DrawGrid(g, PlotRect)
            Axes.Left.DrawGrid(g, PlotRect)
            Dim st = g.Save()
            g.SetClip(Rectangle.Inflate(PlotRect, 6, 6))
            For Each s In Series
                If s.Visible AndAlso s.Count > 0 Then s.Paint(g)
            Next
            g.Restore(st)
            Axes.Bottom.DrawAxis(g, f)
            For Each a In vAxes
                a.DrawAxis(g, f)
            Next
            If SubHeader.Visible AndAlso SubHeader.Text <> "" AndAlso SubHeader.CustomTop >= 0 Then
                Dim sx = If(SubHeader.CustomLeft >= 0, SubHeader.CustomLeft, PlotRect.Left + 4)
                g.DrawString(SubHeader.Text, f, Brushes.DimGray, New RectangleF(sx, SubHeader.CustomTop, Math.Max(bounds.Right - sx, 10), bounds.Height))
            End If
            DrawLegend(g, f, items, bounds.Right - Panel.Px(Panel.MarginRight, bounds.Width) - legendWidth, PlotRect.Top, legendWidth)
        End Sub

        Private Sub DrawLegend(g As Graphics, f As Font, items As List(Of Series), x As Integer, y As Integer, width As Integer)
            m_LegendItems.Clear()
            If items.Count = 0 Then Return
            Dim h = f.Height + 2
            g.FillRectangle(Brushes.White, x, y, width, h * items.Count + 4)
            g.DrawRectangle(Pens.Gray, x, y, width, h * items.Count + 4)
            For Each s In items
                Dim ix = x + 4
                If Legend.CheckBoxes Then
                    ControlPaint.DrawCheckBox(g, ix, y + 4, h - 4, h - 4, If(s.Visible, ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
                    ix += h + 2
                End If
                Dim markers = TryCast(s, CustomPoint)
                If markers IsNot Nothing AndAlso Not TypeOf s Is Line Then
                    markers.Pointer.Draw(g, ix + 9, y + 2 + h \ 2, markers.Pointer.Brush.Color)
                Else
                    Using p As New Pen(s.Color, 2)
                        g.DrawLine(p, ix, y + 2 + h \ 2, ix + 18, y + 2 + h \ 2)
                    End Using
                End If
                g.DrawString(s.Title, f, If(s.Visible, Brushes.Black, Brushes.Gray), ix + 22, y + 3)
                m_LegendItems.Add(New KeyValuePair(Of Rectangle, Series)(New Rectangle(x, y + 2, width, h), s))
                y += h
            Next
        End Sub

        ''' <summary>With check boxes, a click on a legend item toggles its series.</summary>
        Friend Function LegendClick(p As Point) As Boolean
            If Not Legend.CheckBoxes Then Return False
            For Each item In m_LegendItems
                If item.Key.Contains(p) Then
                    item.Value.Visible = Not item.Value.Visible
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

    ''' <summary>The chart control.</summary>
    Public Class TChart
        Inherits Control
        Implements IChart

        Public ReadOnly Property Chart As Chart Implements IChart.Chart
        Public ReadOnly Property Export As Export
        Private m_MouseTool As Tool

        Public Sub New()
            Chart = New Chart(Me)
            Export = New Export(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
            Size = New Size(400, 250)
        End Sub

        Public ReadOnly Property Series As SeriesCollection
            Get
                Return Chart.Series
            End Get
        End Property
        Public ReadOnly Property Axes As Axes
            Get
                Return Chart.Axes
            End Get
        End Property
        Public ReadOnly Property Header As Title
            Get
                Return Chart.Header
            End Get
        End Property
        Public ReadOnly Property SubHeader As Title
            Get
                Return Chart.SubHeader
            End Get
        End Property
        Public ReadOnly Property Legend As Legend
            Get
                Return Chart.Legend
            End Get
        End Property
        Public ReadOnly Property Panel As ChartPanel
            Get
                Return Chart.Panel
            End Get
        End Property
        Public ReadOnly Property Aspect As Aspect
            Get
                Return Chart.Aspect
            End Get
        End Property

        ''' <summary>The header text.</summary>
        Public Overrides Property Text As String
            Get
                Return If(Chart Is Nothing, MyBase.Text, Chart.Header.Text)
            End Get
            Set(value As String)
                If Chart Is Nothing Then MyBase.Text = value Else Chart.Header.Text = value
            End Set
        End Property

        ''' <summary>Paints the chart into a bitmap of the given size, with the child controls
        ''' (such as a custom legend) drawn on top.</summary>
        Friend Function RenderBitmap(w As Integer, h As Integer) As Bitmap
            Dim bmp As New Bitmap(Math.Max(w, 1), Math.Max(h, 1))
            Using g = Graphics.FromImage(bmp)
                Chart.Draw(g, New Rectangle(0, 0, bmp.Width, bmp.Height), Font)
                For i = Controls.Count - 1 To 0 Step -1
                    Dim c = Controls(i)
                    If Not c.Visible OrElse c.Width <= 0 OrElse c.Height <= 0 Then Continue For
                    Using child As New Bitmap(c.Width, c.Height)
                        c.DrawToBitmap(child, New Rectangle(0, 0, c.Width, c.Height))
                        g.DrawImage(child, c.Left + (bmp.Width - Width), c.Top)
                    End Using
                Next
            End Using
            Return bmp
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Chart.Draw(e.Graphics, ClientRectangle, Font)
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            For Each t In Chart.Tools
                If t.Active AndAlso t.MouseDown(e) Then m_MouseTool = t : Return
            Next
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If m_MouseTool IsNot Nothing Then
                m_MouseTool.MouseMove(e)
            Else
                For Each t In Chart.Tools
                    If t.Active Then t.MouseMove(e)
                Next
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If m_MouseTool IsNot Nothing Then m_MouseTool.MouseUp(e)
            m_MouseTool = Nothing
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            If Chart.LegendClick(e.Location) Then Invalidate()
            MyBase.OnMouseClick(e)
        End Sub
    End Class

End Namespace
