' Stand-in for MindFusion.Drawing (MindFusion Diagramming for WinForms): the brushes and pens the
' diagram items keep, turned into GDI+ brushes and pens when painted.
Imports System.Drawing

Namespace MindFusion.Drawing

    ''' <summary>
    ''' MindFusion's ImageAlign also has the other corner and side placements, such as TopRight,
    ''' BottomLeft and BottomCenter; only these five exist in this stub.
    ''' </summary>
    Public Enum ImageAlign
        Center
        Fit
        Stretch
        Tile
        TopLeft
    End Enum

    Public MustInherit Class Brush
        Public MustOverride Function CreateGdiBrush(bounds As RectangleF) As System.Drawing.Brush
        ''' <summary>The colour used where a single colour is needed (pens made from the brush).</summary>
        Public MustOverride ReadOnly Property MainColor As Color
    End Class

    Public Class SolidBrush
        Inherits Brush
        Public Property Color As Color
        Public Sub New()
            Me.New(Color.Black)
        End Sub
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
        Public Overrides Function CreateGdiBrush(bounds As RectangleF) As System.Drawing.Brush
            Return New System.Drawing.SolidBrush(Color)
        End Function
        Public Overrides ReadOnly Property MainColor As Color
            Get
                Return Color
            End Get
        End Property
    End Class

    Public Class LinearGradientBrush
        Inherits Brush
        Public Property Color1 As Color
        Public Property Color2 As Color
        Public Property Angle As Single
        Public Sub New(color1 As Color, color2 As Color)
            Me.Color1 = color1
            Me.Color2 = color2
        End Sub
        Public Overrides Function CreateGdiBrush(bounds As RectangleF) As System.Drawing.Brush
            If bounds.Width < 1 Then bounds.Width = 1
            If bounds.Height < 1 Then bounds.Height = 1
            Return New System.Drawing.Drawing2D.LinearGradientBrush(bounds, Color1, Color2, Angle)
        End Function
        Public Overrides ReadOnly Property MainColor As Color
            Get
                Return Color1
            End Get
        End Property
    End Class

    Public Class Pen
        Private m_Color As Color
        Public Property Width As Single
        Public Property Brush As Brush
        Public Property DashStyle As System.Drawing.Drawing2D.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

        Public Sub New()
            Me.New(Color.Black)
        End Sub
        Public Sub New(color As Color)
            Me.New(color, 0)
        End Sub
        Public Sub New(color As Color, width As Single)
            m_Color = color
            Me.Width = width
        End Sub
        Public Sub New(brush As Brush, width As Single)
            Me.Brush = brush
            Me.Width = width
            If brush IsNot Nothing Then m_Color = brush.MainColor
        End Sub

        Public Property Color As Color
            Get
                Return m_Color
            End Get
            Set(value As Color)
                m_Color = value
                Brush = Nothing
            End Set
        End Property

        ''' <summary>A GDI+ pen; a width of 0 draws one pixel wide whatever the zoom.</summary>
        Public Function CreateGdiPen(bounds As RectangleF) As System.Drawing.Pen
            Dim p As System.Drawing.Pen
            If Brush IsNot Nothing Then
                Using b = Brush.CreateGdiBrush(bounds)
                    p = New System.Drawing.Pen(b, Width)
                End Using
            Else
                p = New System.Drawing.Pen(m_Color, Width)
            End If
            p.DashStyle = DashStyle
            Return p
        End Function
    End Class

End Namespace

Namespace MindFusion.Licensing
    ''' <summary>Stand-in for the MindFusion licence registry: it keeps the keys it is given.</summary>
    Public NotInheritable Class LicenseManager
        Private Shared ReadOnly s_Keys As New List(Of String)
        Public Shared Sub AddLicense(key As String)
            If Not String.IsNullOrEmpty(key) AndAlso Not s_Keys.Contains(key) Then s_Keys.Add(key)
        End Sub
    End Class
End Namespace
