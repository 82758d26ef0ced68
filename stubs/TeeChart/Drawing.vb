' Stand-in for Steema TeeChart (Steema.TeeChart.Drawing): pens, brushes and dash enums used by the
' FUTURE charts. Written from the callers; not the vendor's code.
Imports System.Drawing

Namespace Steema.TeeChart.Drawing

    ''' <summary>Member names match System.Drawing.Drawing2D.DashStyle; callers map them by name.</summary>
    Public Enum DashStyle
        Solid
        Dash
        Dot
        DashDot
        DashDotDot
        Custom
    End Enum

    ''' <summary>Member names match System.Drawing.Drawing2D.DashCap.</summary>
    Public Enum DashCap
        Flat = 0
        Round = 2
        Triangle = 3
    End Enum

    Public Interface IChartPen
        Property Color As Color
        Property Width As Integer
        Property Style As DashStyle
        Property DashCap As DashCap
        Property DashPattern As Single()
        Property UseStyling As Boolean
    End Interface

    Public Interface IChartBrush
        Property Color As Color
    End Interface

    Public Class ChartPen
        Implements IChartPen
        Public Property Color As Color = Color.Black Implements IChartPen.Color
        Public Property Width As Integer = 1 Implements IChartPen.Width
        Public Property Style As DashStyle Implements IChartPen.Style
        Public Property DashCap As DashCap Implements IChartPen.DashCap
        Public Property DashPattern As Single() Implements IChartPen.DashPattern
        Public Property UseStyling As Boolean = True Implements IChartPen.UseStyling
        Public Property Visible As Boolean = True
        ''' <summary>0 (opaque) to 100 (invisible).</summary>
        Public Property Transparency As Integer

        Public Sub New()
        End Sub

        Public Sub New(c As Color)
            Color = c
        End Sub

        ''' <summary>A GDI+ pen with this pen's colour, width, transparency and dash.</summary>
        Friend Function ToGdiPen() As Pen
            Dim c As Color = Color
            If Transparency > 0 Then c = Color.FromArgb(CInt(c.A * (100 - Math.Min(Transparency, 100)) / 100), c)
            Dim p As New Pen(c, Math.Max(Width, 1))
            If UseStyling Then
                p.DashStyle = CType(Style, Global.System.Drawing.Drawing2D.DashStyle)
                If DashPattern IsNot Nothing AndAlso DashPattern.Length > 0 Then p.DashPattern = DashPattern
                p.DashCap = CType(DashCap, Global.System.Drawing.Drawing2D.DashCap)
            End If
            Return p
        End Function
    End Class

    Public Class ChartBrush
        Implements IChartBrush
        Public Property Color As Color = Color.White Implements IChartBrush.Color
    End Class

End Namespace
