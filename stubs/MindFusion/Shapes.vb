' Stand-in for MindFusion Diagramming (WinForms): node shapes (outlines given in a 0..100 box),
' the stock shapes and arrow heads, shape decorations, and themes holding per-type styles.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports MFBrush = MindFusion.Drawing.Brush
Imports MFPen = MindFusion.Drawing.Pen

Namespace MindFusion.Diagramming

    ''' <summary>
    ''' Keeps id-named outlines in one shared, case-insensitive registry that FromId reads. The
    ''' stock shapes are built on the first access to Shapes or FromId. CreatePath fits a shape to a
    ''' rectangle: polygon points in the 0..100 box are scaled into the rectangle, and the ellipse
    ''' and rounded-rectangle kinds are drawn straight into it. Arrow heads are polygons without an
    ''' id, so they stay out of the registry. Theme.GetStyle walks from a type up its base types to
    ''' the nearest registered style.
    ''' </summary>
    Public Class Shape
        Private Shared ReadOnly s_Shapes As New Dictionary(Of String, Shape)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Outline As PointF()
        Private ReadOnly m_Kind As Integer ' 0 polygon, 1 ellipse, 2 rounded rectangle

        ''' <summary>A polygon outline in a 0..100 box; a non-empty id registers it for FromId.</summary>
        Public Sub New(outline As PointF(), id As String)
            Me.New(outline, 0, id)
        End Sub

        Public Sub New(outline As PointF(), decorations As IEnumerable(Of ShapeDecoration), id As String)
            Me.New(outline, 0, id)
            If decorations IsNot Nothing Then ShapeDecorations = New List(Of ShapeDecoration)(decorations)
        End Sub

        Friend Sub New(outline As PointF(), kind As Integer, id As String)
            m_Outline = outline
            m_Kind = kind
            Me.Id = id
            If Not String.IsNullOrEmpty(id) Then
                SyncLock s_Shapes
                    s_Shapes(id) = Me
                End SyncLock
            End If
        End Sub

        Public ReadOnly Property Id As String
        Public Property ShapeDecorations As List(Of ShapeDecoration)

        ''' <summary>The registered shape with this id, or Nothing.</summary>
        Public Shared Function FromId(id As String) As Shape
            Shapes.EnsureCreated()
            Dim found As Shape = Nothing
            If id IsNot Nothing Then
                SyncLock s_Shapes
                    s_Shapes.TryGetValue(id, found)
                End SyncLock
            End If
            Return found
        End Function

        ''' <summary>The outline fitted to the given rectangle.</summary>
        Public Function CreatePath(bounds As RectangleF) As GraphicsPath
            Dim path As New GraphicsPath()
            Select Case m_Kind
                Case 1
                    path.AddEllipse(bounds)
                Case 2
                    Dim r As Single = Math.Min(bounds.Width, bounds.Height) / 5
                    If r <= 0 Then
                        path.AddRectangle(bounds)
                    Else
                        path.AddArc(bounds.X, bounds.Y, r * 2, r * 2, 180, 90)
                        path.AddArc(bounds.Right - r * 2, bounds.Y, r * 2, r * 2, 270, 90)
                        path.AddArc(bounds.Right - r * 2, bounds.Bottom - r * 2, r * 2, r * 2, 0, 90)
                        path.AddArc(bounds.X, bounds.Bottom - r * 2, r * 2, r * 2, 90, 90)
                        path.CloseFigure()
                    End If
                Case Else
                    path.AddPolygon(m_Outline.Select(Function(p) New PointF(bounds.X + p.X * bounds.Width / 100, bounds.Y + p.Y * bounds.Height / 100)).ToArray())
            End Select
            Return path
        End Function

        ''' <summary>The outline as points in the 0..100 box (arrow heads are drawn from these).</summary>
        Friend ReadOnly Property Outline As PointF()
            Get
                Return m_Outline
            End Get
        End Property
    End Class

    ''' <summary>A part drawn over a node's shape, inside the given 0..100 box of the node.</summary>
    Public Class ShapeDecoration
        Public Sub New(shape As Shape, box As RectangleF, brush As MFBrush, pen As MFPen)
            Me.Shape = shape
            Me.Box = box
            Me.Brush = brush
            Me.Pen = pen
        End Sub
        Public Property Shape As Shape
        Public Property Box As RectangleF
        Public Property Brush As MFBrush
        Public Property Pen As MFPen
    End Class

    Public NotInheritable Class Shapes
        Private Shared s_Created As Boolean
        Private Shared s_Rectangle, s_RoundRect, s_Ellipse, s_Decision, s_Triangle, s_Hexagon, s_OffpageReference As Shape

        Friend Shared Sub EnsureCreated()
            If s_Created Then Return
            s_Created = True
            ' Only these seven stock shapes exist here, so FromId gives Nothing for the ids of
            ' MindFusion's many other stock shapes, such as Cylinder, which the library defines.
            s_Rectangle = New Shape(Pts(0, 0, 100, 0, 100, 100, 0, 100), "Rectangle")
            s_RoundRect = New Shape(Pts(0, 0, 100, 0, 100, 100, 0, 100), 2, "RoundRect")
            s_Ellipse = New Shape(Nothing, 1, "Ellipse")
            s_Decision = New Shape(Pts(50, 0, 100, 50, 50, 100, 0, 50), "Decision")
            s_Triangle = New Shape(Pts(50, 0, 100, 100, 0, 100), "Triangle")
            s_Hexagon = New Shape(Pts(25, 0, 75, 0, 100, 50, 75, 100, 25, 100, 0, 50), "Hexagon")
            s_OffpageReference = New Shape(Pts(0, 0, 100, 0, 100, 70, 50, 100, 0, 70), "OffpageReference")
        End Sub

        Friend Shared Function Pts(ParamArray xy As Single()) As PointF()
            Dim result(xy.Length \ 2 - 1) As PointF
            For i As Integer = 0 To result.Length - 1
                result(i) = New PointF(xy(2 * i), xy(2 * i + 1))
            Next
            Return result
        End Function

        Public Shared ReadOnly Property Rectangle As Shape
            Get
                EnsureCreated()
                Return s_Rectangle
            End Get
        End Property
        Public Shared ReadOnly Property RoundRect As Shape
            Get
                EnsureCreated()
                Return s_RoundRect
            End Get
        End Property
        Public Shared ReadOnly Property Ellipse As Shape
            Get
                EnsureCreated()
                Return s_Ellipse
            End Get
        End Property
        Public Shared ReadOnly Property Decision As Shape
            Get
                EnsureCreated()
                Return s_Decision
            End Get
        End Property
        Public Shared ReadOnly Property Triangle As Shape
            Get
                EnsureCreated()
                Return s_Triangle
            End Get
        End Property
        Public Shared ReadOnly Property Hexagon As Shape
            Get
                EnsureCreated()
                Return s_Hexagon
            End Get
        End Property
        Public Shared ReadOnly Property OffpageReference As Shape
            Get
                EnsureCreated()
                Return s_OffpageReference
            End Get
        End Property
    End Class

    ''' <summary>Arrow heads: outlines with the tip at (50,0) and the base along y = 100.</summary>
    Public NotInheritable Class ArrowHeads
        Public Shared ReadOnly Triangle As New Shape(Shapes.Pts(50, 0, 100, 100, 0, 100), Nothing)
        Public Shared ReadOnly Arrow As New Shape(Shapes.Pts(50, 0, 100, 100, 50, 70, 0, 100), Nothing)
        Public Shared ReadOnly Reversed As New Shape(Shapes.Pts(0, 0, 100, 0, 50, 100), Nothing)
    End Class

    ''' <summary>Default appearance for items of a type that don't set their own.</summary>
    Public Class Style
        Public Property Brush As MFBrush
        Public Property Pen As MFPen
        Public Property TextBrush As MFBrush
        Public Property Font As Font
    End Class

    Public Class Theme
        Private ReadOnly m_Styles As New Dictionary(Of Type, Style)
        Public Sub RegisterStyle(itemType As Type, style As Style)
            m_Styles(itemType) = style
        End Sub
        ''' <summary>The style registered for the type or its nearest base type.</summary>
        Public Function GetStyle(itemType As Type) As Style
            Dim t As Type = itemType
            While t IsNot Nothing
                Dim s As Style = Nothing
                If m_Styles.TryGetValue(t, s) Then Return s
                t = t.BaseType
            End While
            Return Nothing
        End Function
    End Class

End Namespace
