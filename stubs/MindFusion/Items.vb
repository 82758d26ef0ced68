' Stand-in for MindFusion Diagramming (WinForms): diagram items (nodes, shape nodes, containers,
' links) and groups. Items keep their bounds, text, image, brushes and tag, and paint themselves.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports MFBrush = MindFusion.Drawing.Brush
Imports MFPen = MindFusion.Drawing.Pen

Namespace MindFusion.Diagramming

    Public MustInherit Class DiagramItem
        Friend m_Parent As Diagram
        Private m_Visible As Boolean = True
        Private m_Pen As MFPen
        Private m_Brush As MFBrush
        Private m_TextBrush As MFBrush
        Private m_Font As Font
        Private m_Text As String = ""

        Public ReadOnly Property Parent As Diagram
            Get
                Return m_Parent
            End Get
        End Property
        Public Property Tag As Object
        Public Property ToolTip As String = ""
        Public Property Locked As Boolean
        Public Property LayerIndex As Integer = -1
        Public Property MasterGroup As Group
        Public Property SubordinateGroup As Group

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value
                Invalidate()
            End Set
        End Property
        Public Property Pen As MFPen
            Get
                Return m_Pen
            End Get
            Set(value As MFPen)
                m_Pen = value
                Invalidate()
            End Set
        End Property
        Public Property Brush As MFBrush
            Get
                Return m_Brush
            End Get
            Set(value As MFBrush)
                m_Brush = value
                Invalidate()
            End Set
        End Property
        Public Property TextBrush As MFBrush
            Get
                Return m_TextBrush
            End Get
            Set(value As MFBrush)
                m_TextBrush = value
                Invalidate()
            End Set
        End Property
        Public Property Font As Font
            Get
                If m_Font Is Nothing AndAlso m_Parent IsNot Nothing Then Return m_Parent.Font
                Return If(m_Font, SystemFonts.DefaultFont)
            End Get
            Set(value As Font)
                m_Font = value
                Invalidate()
            End Set
        End Property
        Public Overridable Property Text As String
            Get
                Return m_Text
            End Get
            Set(value As String)
                m_Text = If(value, "")
                Invalidate()
            End Set
        End Property

        ''' <summary>The pen the item is drawn with; one is created when the item has none.</summary>
        Public ReadOnly Property EffectivePen As MFPen
            Get
                If m_Pen Is Nothing Then
                    Dim s As Style = GetStyle()
                    m_Pen = New MFPen(If(s?.Pen IsNot Nothing, s.Pen.Color, Color.Black), If(s?.Pen IsNot Nothing, s.Pen.Width, 0))
                End If
                Return m_Pen
            End Get
        End Property

        Public ReadOnly Property Selected As Boolean
            Get
                Return m_Parent IsNot Nothing AndAlso m_Parent.Selection.Contains(Me)
            End Get
        End Property

        ''' <summary>Brings the item to the top of the Z order (and its attached items with it).</summary>
        Public Sub ZTop(changeGroup As Boolean)
            If m_Parent Is Nothing Then Return
            m_Parent.m_Items.Remove(Me)
            m_Parent.m_Items.Add(Me)
            If changeGroup AndAlso SubordinateGroup IsNot Nothing Then
                For Each a In SubordinateGroup.AttachedItems
                    a.ZTop(True)
                Next
            End If
            Invalidate()
        End Sub

        Public Sub ZBottom(changeGroup As Boolean)
            If m_Parent Is Nothing Then Return
            If changeGroup AndAlso SubordinateGroup IsNot Nothing Then
                For Each a In SubordinateGroup.AttachedItems
                    a.ZBottom(True)
                Next
            End If
            m_Parent.m_Items.Remove(Me)
            m_Parent.m_Items.Insert(0, Me)
            Invalidate()
        End Sub

        Protected Sub Invalidate()
            If m_Parent IsNot Nothing Then m_Parent.Invalidate()
        End Sub

        Friend Function GetStyle() As Style
            If m_Parent Is Nothing OrElse m_Parent.Theme Is Nothing Then Return Nothing
            Return m_Parent.Theme.GetStyle(Me.GetType())
        End Function

        Friend Function EffectiveBrush() As MFBrush
            Return If(m_Brush, GetStyle()?.Brush)
        End Function

        Friend Function EffectiveTextBrush() As MFBrush
            Return If(m_TextBrush, GetStyle()?.TextBrush)
        End Function

        Friend Function GdiPen(bounds As RectangleF) As System.Drawing.Pen
            Dim p As MFPen = If(m_Pen, GetStyle()?.Pen)
            If p Is Nothing Then Return New System.Drawing.Pen(Color.Black, 0)
            Return p.CreateGdiPen(bounds)
        End Function

        Friend MustOverride Sub Draw(g As Graphics)
        Friend MustOverride Function HitTest(pt As PointF, tolerance As Single) As Boolean
        Friend MustOverride Function GetBounds() As RectangleF

        ''' <summary>True when the item is shown: visible and not inside a folded container.</summary>
        Friend Overridable Function IsShown() As Boolean
            Return Visible
        End Function
    End Class

    Public MustInherit Class DiagramNode
        Inherits DiagramItem

        Private m_Bounds As RectangleF
        Private m_Angle As Single
        Friend ReadOnly m_Incoming As New List(Of DiagramLink)
        Friend ReadOnly m_Outgoing As New List(Of DiagramLink)
        Friend m_Container As ContainerNode

        Public Property EnabledHandles As AdjustmentHandles = AdjustmentHandles.All
        Public Property HandlesStyle As HandlesStyle = HandlesStyle.SquareHandles
        Public Property Expandable As Boolean
        Public Property AllowIncomingLinks As Boolean = True
        Public Property AllowOutgoingLinks As Boolean = True

        Public Overridable Property Bounds As RectangleF
            Get
                Return m_Bounds
            End Get
            Set(value As RectangleF)
                Dim old As RectangleF = m_Bounds
                m_Bounds = value
                If old <> value Then OnBoundsChanged(old)
            End Set
        End Property

        ''' <summary>Moves what follows this node: attached items, fixed link ends, a growing container.</summary>
        Protected Overridable Sub OnBoundsChanged(oldBounds As RectangleF)
            If SubordinateGroup IsNot Nothing Then SubordinateGroup.MasterMoved()
            Dim dx As Single = m_Bounds.X - oldBounds.X, dy As Single = m_Bounds.Y - oldBounds.Y
            For Each l In m_Outgoing
                If l.m_FixedPoints Then l.m_Start = New PointF(l.m_Start.X + dx, l.m_Start.Y + dy)
            Next
            For Each l In m_Incoming
                If l.m_FixedPoints Then l.m_End = New PointF(l.m_End.X + dx, l.m_End.Y + dy)
            Next
            If m_Container IsNot Nothing Then m_Container.ChildMoved(Me)
            Invalidate()
        End Sub

        Public Property RotationAngle As Single
            Get
                Return m_Angle
            End Get
            Set(value As Single)
                m_Angle = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property IncomingLinks As List(Of DiagramLink)
            Get
                Return New List(Of DiagramLink)(m_Incoming)
            End Get
        End Property
        Public ReadOnly Property OutgoingLinks As List(Of DiagramLink)
            Get
                Return New List(Of DiagramLink)(m_Outgoing)
            End Get
        End Property

        Public Function GetCenter() As PointF
            Return New PointF(m_Bounds.X + m_Bounds.Width / 2, m_Bounds.Y + m_Bounds.Height / 2)
        End Function

        ''' <summary>The axis-aligned rectangle around the node turned by its rotation angle.</summary>
        Public Function GetRotatedBounds() As RectangleF
            If m_Angle Mod 360 = 0 Then Return m_Bounds
            Dim pts As PointF() = {New PointF(m_Bounds.Left, m_Bounds.Top), New PointF(m_Bounds.Right, m_Bounds.Top),
                                   New PointF(m_Bounds.Right, m_Bounds.Bottom), New PointF(m_Bounds.Left, m_Bounds.Bottom)}
            Using m As New Matrix()
                m.RotateAt(m_Angle, GetCenter())
                m.TransformPoints(pts)
            End Using
            Dim x0 = pts.Min(Function(p) p.X), y0 = pts.Min(Function(p) p.Y)
            Return RectangleF.FromLTRB(x0, y0, pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y))
        End Function

        Public Sub Move(x As Single, y As Single)
            Bounds = New RectangleF(x, y, m_Bounds.Width, m_Bounds.Height)
        End Sub

        Public Sub Resize(width As Single, height As Single)
            Bounds = New RectangleF(m_Bounds.X, m_Bounds.Y, width, height)
        End Sub

        ''' <summary>True when the point (document units) lies inside the node, rotation included.</summary>
        Public Function ContainsPoint(pt As PointF) As Boolean
            If m_Angle Mod 360 <> 0 Then
                Dim pts As PointF() = {pt}
                Using m As New Matrix()
                    m.RotateAt(-m_Angle, GetCenter())
                    m.TransformPoints(pts)
                End Using
                pt = pts(0)
            End If
            Return m_Bounds.Contains(pt)
        End Function

        Friend Overrides Function HitTest(pt As PointF, tolerance As Single) As Boolean
            Return ContainsPoint(pt)
        End Function

        Friend Overrides Function GetBounds() As RectangleF
            Return GetRotatedBounds()
        End Function

        Friend Overrides Function IsShown() As Boolean
            ' Items attached to a master that follows containment are hidden with it.
            If MasterGroup IsNot Nothing AndAlso MasterGroup.FollowMasterContainment AndAlso MasterGroup.MainItem IsNot Me AndAlso
                Not MasterGroup.MainItem.IsShown() Then Return False
            Dim c As ContainerNode = m_Container
            While c IsNot Nothing
                If c.Folded OrElse Not c.Visible Then Return False
                c = c.m_Container
            End While
            Return Visible
        End Function

        ''' <summary>Runs the drawing with the graphics turned by the node's rotation.</summary>
        Friend Sub WithRotation(g As Graphics, rotate As Boolean, draw As Action)
            Dim state = g.Save()
            If rotate AndAlso m_Angle Mod 360 <> 0 Then
                Dim c As PointF = GetCenter()
                g.TranslateTransform(c.X, c.Y)
                g.RotateTransform(m_Angle)
                g.TranslateTransform(-c.X, -c.Y)
            End If
            draw()
            g.Restore(state)
        End Sub

        Friend Sub DrawText(g As Graphics, text As String, rect As RectangleF, format As StringFormat, brush As MFBrush)
            If String.IsNullOrEmpty(text) Then Return
            Using b = If(brush, New MindFusion.Drawing.SolidBrush(Color.Black)).CreateGdiBrush(rect)
                g.DrawString(text, Font, b, rect, If(format, m_Parent?.TextFormat))
            End Using
        End Sub
    End Class

    Public Class ShapeNode
        Inherits DiagramNode

        Private m_Shape As Shape
        Private m_Image As Image
        Private m_TextFormat As StringFormat

        Public Sub New()
        End Sub

        ''' <summary>A node taking its defaults (shape, text format) from the diagram; it is not added.</summary>
        Public Sub New(parent As Diagram)
            If parent IsNot Nothing Then
                m_Shape = parent.DefaultShape
                m_TextFormat = parent.TextFormat
            End If
        End Sub

        Public Property Shape As Shape
            Get
                Return If(m_Shape, Shapes.Rectangle)
            End Get
            Set(value As Shape)
                m_Shape = value
                Invalidate()
            End Set
        End Property
        Public Property Image As Image
            Get
                Return m_Image
            End Get
            Set(value As Image)
                m_Image = value
                Invalidate()
            End Set
        End Property
        Public Property TextFormat As StringFormat
            Get
                Return If(m_TextFormat, If(Parent?.TextFormat, New StringFormat()))
            End Get
            Set(value As StringFormat)
                m_TextFormat = value
                Invalidate()
            End Set
        End Property
        Public Property ImageAlign As MindFusion.Drawing.ImageAlign = MindFusion.Drawing.ImageAlign.Fit
        Public Property RotateText As Boolean
        Public Property RotateImage As Boolean = True
        ''' <summary>A transparent node draws nothing and can't be hit.</summary>
        Public Property Transparent As Boolean

        Public Sub ResizeToFitImage()
            If m_Image Is Nothing Then Return
            Dim f As Single = If(Parent Is Nothing, 1, Parent.PixelsPerUnit)
            Resize(m_Image.Width / f, m_Image.Height / f)
        End Sub

        ''' <summary>Fits the node to its text; KeepWidth keeps the width and fits the height.</summary>
        Public Sub ResizeToFitText(fit As FitSize)
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                Dim f As Single = If(Parent Is Nothing, 1, Parent.PixelsPerUnit)
                g.PageUnit = GraphicsUnit.Pixel
                Dim width As Single = If(fit = FitSize.KeepWidth, Bounds.Width * f, Integer.MaxValue)
                Dim sz As SizeF = g.MeasureString(If(Text = "", " ", Text), Font, New SizeF(width, Integer.MaxValue), TextFormat)
                Select Case fit
                    Case FitSize.KeepWidth
                        Resize(Bounds.Width, sz.Height / f + 2)
                    Case FitSize.KeepHeight
                        Resize(sz.Width / f + 4, Bounds.Height)
                    Case Else
                        Resize(sz.Width / f + 4, sz.Height / f + 2)
                End Select
            End Using
        End Sub

        Friend Overrides Function HitTest(pt As PointF, tolerance As Single) As Boolean
            Return Not Transparent AndAlso MyBase.HitTest(pt, tolerance)
        End Function

        Friend Overrides Sub Draw(g As Graphics)
            ' A transparent node draws nothing at all in this stub, not even its text or image. In
            ' MindFusion, a transparent node skips only its outline and fill and still draws its
            ' text and image.
            If Transparent Then Return
            Dim r As RectangleF = Bounds
            WithRotation(g, True,
                Sub()
                    Using path = Shape.CreatePath(r)
                        Dim br As MFBrush = EffectiveBrush()
                        If br IsNot Nothing Then
                            Using b = br.CreateGdiBrush(r)
                                g.FillPath(b, path)
                            End Using
                        End If
                        If m_Image IsNot Nothing AndAlso RotateImage Then DrawImage(g, r)
                        If Shape.ShapeDecorations IsNot Nothing Then
                            For Each d In Shape.ShapeDecorations
                                Dim dr As New RectangleF(r.X + d.Box.X * r.Width / 100, r.Y + d.Box.Y * r.Height / 100, d.Box.Width * r.Width / 100, d.Box.Height * r.Height / 100)
                                Using dp = d.Shape.CreatePath(dr)
                                    If d.Brush IsNot Nothing Then
                                        Using b = d.Brush.CreateGdiBrush(dr)
                                            g.FillPath(b, dp)
                                        End Using
                                    End If
                                    Using p = If(d.Pen, If(Pen, New MFPen(Color.Black))).CreateGdiPen(dr)
                                        g.DrawPath(p, dp)
                                    End Using
                                End Using
                            Next
                        End If
                        Using p = GdiPen(r)
                            g.DrawPath(p, path)
                        End Using
                    End Using
                End Sub)
            If m_Image IsNot Nothing AndAlso Not RotateImage Then DrawImage(g, r)
            WithRotation(g, RotateText, Sub() DrawText(g, Text, r, TextFormat, EffectiveTextBrush()))
        End Sub

        Private Sub DrawImage(g As Graphics, r As RectangleF)
            Dim img As Image = m_Image
            Select Case ImageAlign
                Case MindFusion.Drawing.ImageAlign.Stretch
                    g.DrawImage(img, r)
                Case MindFusion.Drawing.ImageAlign.Fit
                    Dim s As Single = Math.Min(r.Width / img.Width, r.Height / img.Height)
                    Dim w As Single = img.Width * s, h As Single = img.Height * s
                    g.DrawImage(img, r.X + (r.Width - w) / 2, r.Y + (r.Height - h) / 2, w, h)
                Case MindFusion.Drawing.ImageAlign.TopLeft
                    g.DrawImage(img, r.X, r.Y, img.Width / g.DpiX * 96, img.Height / g.DpiY * 96)
                ' Center and Tile both end up here and draw one copy of the image at its natural
                ' size, centred in the node. MindFusion's Tile fills the node with repeated copies
                ' of the image instead.
                Case Else
                    Dim f As Single = If(Parent Is Nothing, 1, Parent.PixelsPerUnit)
                    Dim w As Single = img.Width / f, h As Single = img.Height / f
                    g.DrawImage(img, r.X + (r.Width - w) / 2, r.Y + (r.Height - h) / 2, w, h)
            End Select
        End Sub
    End Class

    ''' <summary>A node holding other nodes; moving it moves them, and it can fold to its caption.</summary>
    Public Class ContainerNode
        Inherits DiagramNode

        Private ReadOnly m_Children As New List(Of DiagramNode)
        Private m_Folded As Boolean
        Private m_UnfoldedHeight As Single
        Private m_Caption As String = ""
        Private m_Shape As SimpleShape

        Public Sub New()
        End Sub

        Public Sub New(parent As Diagram)
            If parent IsNot Nothing Then
                CaptionHeight = parent.ContainerCaptionHeight
                Caption = parent.ContainerCaption
            End If
        End Sub

        Public Property CaptionBrush As MFBrush
        Public Property CaptionFormat As StringFormat = New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        Public Property CaptionHeight As Single = 17
        Public Property Foldable As Boolean
        Public Property AllowAddChildren As Boolean = True
        Public Property AllowRemoveChildren As Boolean = True
        Public Property AutoGrow As Boolean = True
        Public Property AutoShrink As Boolean

        Public Property Caption As String
            Get
                Return m_Caption
            End Get
            Set(value As String)
                m_Caption = If(value, "")
                Invalidate()
            End Set
        End Property
        Public Property Shape As SimpleShape
            Get
                Return m_Shape
            End Get
            Set(value As SimpleShape)
                m_Shape = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property Children As List(Of DiagramNode)
            Get
                Return New List(Of DiagramNode)(m_Children)
            End Get
        End Property

        ''' <summary>Folding shrinks the container to its caption and hides its children.</summary>
        Public Property Folded As Boolean
            Get
                Return m_Folded
            End Get
            Set(value As Boolean)
                If value = m_Folded Then Return
                m_Folded = value
                Dim r As RectangleF = Bounds
                If value Then
                    m_UnfoldedHeight = r.Height
                    Bounds = New RectangleF(r.X, r.Y, r.Width, CaptionHeight)
                ElseIf m_UnfoldedHeight > 0 Then
                    Bounds = New RectangleF(r.X, r.Y, r.Width, m_UnfoldedHeight)
                End If
            End Set
        End Property

        Public Shared Function GetContainer(node As DiagramNode) As ContainerNode
            Return node?.m_Container
        End Function

        Public Sub Add(node As DiagramNode)
            If node Is Nothing OrElse node Is Me OrElse m_Children.Contains(node) Then Return
            If node.m_Container IsNot Nothing Then node.m_Container.Remove(node)
            m_Children.Add(node)
            node.m_Container = Me
            ' Children are drawn over their container.
            If Parent IsNot Nothing AndAlso Parent.m_Items.IndexOf(Me) > Parent.m_Items.IndexOf(node) Then
                Parent.m_Items.Remove(Me)
                Parent.m_Items.Insert(Parent.m_Items.IndexOf(node), Me)
            End If
            ChildMoved(node)
            If Parent IsNot Nothing Then Parent.Raise("ContainerChildAdded", New ContainerChildEventArgs(Me, node))
        End Sub

        Public Sub Remove(node As DiagramNode)
            If Not m_Children.Remove(node) Then Return
            node.m_Container = Nothing
            If Parent IsNot Nothing Then Parent.Raise("ContainerChildRemoved", New ContainerChildEventArgs(Me, node))
        End Sub

        ''' <summary>Whether the item may be dropped into this container.</summary>
        Public Overridable Function OnDropOver(item As DiagramItem) As Boolean
            Return AllowAddChildren AndAlso TypeOf item Is DiagramNode AndAlso item IsNot Me
        End Function

        ''' <summary>Whether the item may be dragged over this container.</summary>
        Public Overridable Function OnDragOver(item As DiagramItem) As Boolean
            Return OnDropOver(item)
        End Function

        ''' <summary>Grows the container around a child that moved out of it (when AutoGrow is on).</summary>
        Friend Sub ChildMoved(child As DiagramNode)
            If Not AutoGrow OrElse m_Folded OrElse (Parent IsNot Nothing AndAlso Parent.m_Dragging) Then Return
            Dim r As RectangleF = Bounds, c As RectangleF = child.GetRotatedBounds()
            Dim grown As RectangleF = RectangleF.Union(r, RectangleF.FromLTRB(c.Left - 5, c.Top - CaptionHeight - 5, c.Right + 5, c.Bottom + 5))
            If grown <> r Then
                m_Growing = True
                Bounds = grown
                m_Growing = False
            End If
        End Sub
        Private m_Growing As Boolean

        Protected Overrides Sub OnBoundsChanged(oldBounds As RectangleF)
            Dim dx As Single = Bounds.X - oldBounds.X, dy As Single = Bounds.Y - oldBounds.Y
            If Not m_Growing AndAlso (dx <> 0 OrElse dy <> 0) AndAlso Bounds.Size = oldBounds.Size Then
                For Each ch In m_Children
                    ch.Move(ch.Bounds.X + dx, ch.Bounds.Y + dy)
                Next
            End If
            MyBase.OnBoundsChanged(oldBounds)
        End Sub

        Friend Function FoldGlyph() As RectangleF
            Dim r As RectangleF = Bounds
            Dim s As Single = Math.Min(12, CaptionHeight - 4)
            Return New RectangleF(r.Right - s - 3, r.Y + (CaptionHeight - s) / 2, s, s)
        End Function

        Friend Overrides Sub Draw(g As Graphics)
            Dim r As RectangleF = Bounds
            WithRotation(g, True,
                Sub()
                    Dim sh As Shape = If(m_Shape = SimpleShape.RoundedRectangle, Shapes.RoundRect, Shapes.Rectangle)
                    Using path = sh.CreatePath(r)
                        Dim br As MFBrush = EffectiveBrush()
                        If br IsNot Nothing Then
                            Using b = br.CreateGdiBrush(r)
                                g.FillPath(b, path)
                            End Using
                        End If
                        Using p = GdiPen(r)
                            g.DrawPath(p, path)
                            g.DrawLine(p, r.X, r.Y + CaptionHeight, r.Right, r.Y + CaptionHeight)
                            If Foldable Then
                                Dim gr As RectangleF = FoldGlyph()
                                g.DrawRectangle(p, gr.X, gr.Y, gr.Width, gr.Height)
                                g.DrawLine(p, gr.X + 2, gr.Y + gr.Height / 2, gr.Right - 2, gr.Y + gr.Height / 2)
                                If m_Folded Then g.DrawLine(p, gr.X + gr.Width / 2, gr.Y + 2, gr.X + gr.Width / 2, gr.Bottom - 2)
                            End If
                        End Using
                    End Using
                    DrawText(g, Caption, New RectangleF(r.X, r.Y, r.Width, CaptionHeight), CaptionFormat, If(CaptionBrush, EffectiveTextBrush()))
                End Sub)
        End Sub
    End Class

    ''' <summary>Items attached to a master item; they follow it when it moves and go when it is deleted.</summary>
    Public Class Group
        Private ReadOnly m_Attached As New List(Of Attachment)

        Private Class Attachment
            Public Node As DiagramNode
            Public Side As Integer
            Public IsCorner As Boolean
            Public Offset As PointF
        End Class

        Public Sub New(mainItem As DiagramItem)
            Me.MainItem = mainItem
            mainItem.SubordinateGroup = Me
        End Sub

        Public ReadOnly Property MainItem As DiagramItem
        Public Property AutoDeleteItems As Boolean
        Public Property FollowMasterContainment As Boolean
        Public Property FollowMasterRotation As GroupRotation
        Public Property Expandable As Boolean

        Public ReadOnly Property AttachedItems As List(Of DiagramItem)
            Get
                Return m_Attached.Select(Function(a) CType(a.Node, DiagramItem)).ToList()
            End Get
        End Property

        ''' <summary>Attaches a node to the middle of a side: 0 top, 1 right, 2 bottom, 3 left.</summary>
        Public Sub AttachToSideMiddle(node As DiagramNode, side As Integer)
            Attach(node, side, False)
        End Sub

        ''' <summary>Attaches a node to a corner: 0 top-left, 1 top-right, 2 bottom-right, 3 bottom-left.</summary>
        Public Sub AttachToCorner(node As DiagramNode, corner As Integer)
            Attach(node, corner, True)
        End Sub

        Public Sub Detach(item As DiagramItem)
            m_Attached.RemoveAll(Function(a) a.Node Is item)
            If item IsNot Nothing AndAlso item.MasterGroup Is Me Then item.MasterGroup = Nothing
        End Sub

        Private Sub Attach(node As DiagramNode, index As Integer, isCorner As Boolean)
            Detach(node)
            Dim anchor As PointF = GetAnchor(index, isCorner)
            m_Attached.Add(New Attachment With {.Node = node, .Side = index, .IsCorner = isCorner,
                           .Offset = New PointF(node.Bounds.X - anchor.X, node.Bounds.Y - anchor.Y)})
            node.MasterGroup = Me
        End Sub

        Private Function GetAnchor(index As Integer, isCorner As Boolean) As PointF
            Dim n As DiagramNode = TryCast(MainItem, DiagramNode)
            If n Is Nothing Then Return PointF.Empty
            Dim r As RectangleF = n.GetRotatedBounds()
            Dim cx As Single = r.X + r.Width / 2, cy As Single = r.Y + r.Height / 2
            If isCorner Then
                Select Case index
                    Case 1 : Return New PointF(r.Right, r.Top)
                    Case 2 : Return New PointF(r.Right, r.Bottom)
                    Case 3 : Return New PointF(r.Left, r.Bottom)
                    Case Else : Return New PointF(r.Left, r.Top)
                End Select
            End If
            Select Case index
                Case 1 : Return New PointF(r.Right, cy)
                Case 2 : Return New PointF(cx, r.Bottom)
                Case 3 : Return New PointF(r.Left, cy)
                Case Else : Return New PointF(cx, r.Top)
            End Select
        End Function

        Friend Sub MasterMoved()
            For Each a In m_Attached.ToList()
                Dim anchor As PointF = GetAnchor(a.Side, a.IsCorner)
                a.Node.Move(anchor.X + a.Offset.X, anchor.Y + a.Offset.Y)
            Next
        End Sub
    End Class

    Public Class DiagramLink
        Inherits DiagramItem

        Private m_Origin As DiagramNode
        Private m_Destination As DiagramNode
        Friend m_Start As PointF
        Friend m_End As PointF
        Friend m_FixedPoints As Boolean
        Private m_Shape As LinkShape = LinkShape.Polyline

        Public Sub New(parent As Diagram)
            If parent IsNot Nothing Then
                m_Shape = parent.LinkShape
                SegmentCount = parent.LinkSegments
            End If
        End Sub

        Public Sub New(parent As Diagram, origin As DiagramNode, destination As DiagramNode)
            Me.New(parent)
            Me.Origin = origin
            Me.Destination = destination
        End Sub

        ''' <summary>
        ''' This stub never reads SegmentCount: GetPoints gives two points, or three for Cascading,
        ''' whatever the count. In MindFusion the count sets how many segments the link has.
        ''' </summary>
        Public Property SegmentCount As Integer = 1
        ''' <summary>
        ''' This stub never reads AutoRoute, so links are never routed around other nodes, unlike
        ''' MindFusion when AutoRoute is on.
        ''' </summary>
        Public Property AutoRoute As Boolean
        Public Property AllowMoveStart As Boolean = True
        Public Property AllowMoveEnd As Boolean = True
        Public Property HeadShape As Shape = ArrowHeads.Triangle
        Public Property BaseShape As Shape
        Public Property IntermediateShape As Shape
        Public Property HeadShapeSize As Single = 5
        Public Property HeadPen As MFPen
        Public Property HeadBrush As MFBrush
        Public Property BaseBrush As MFBrush

        Public Property Shape As LinkShape
            Get
                Return m_Shape
            End Get
            Set(value As LinkShape)
                m_Shape = value
                Invalidate()
            End Set
        End Property

        Public Property Origin As DiagramNode
            Get
                Return m_Origin
            End Get
            Set(value As DiagramNode)
                If m_Origin IsNot Nothing Then m_Origin.m_Outgoing.Remove(Me)
                m_Origin = value
                If value IsNot Nothing Then value.m_Outgoing.Add(Me)
                m_FixedPoints = False
                Invalidate()
            End Set
        End Property

        Public Property Destination As DiagramNode
            Get
                Return m_Destination
            End Get
            Set(value As DiagramNode)
                If m_Destination IsNot Nothing Then m_Destination.m_Incoming.Remove(Me)
                m_Destination = value
                If value IsNot Nothing Then value.m_Incoming.Add(Me)
                m_FixedPoints = False
                Invalidate()
            End Set
        End Property

        ''' <summary>Setting an end point fixes the link's ends; they then move with their nodes.</summary>
        Public Property StartPoint As PointF
            Get
                Return GetPoints()(0)
            End Get
            Set(value As PointF)
                FixPoints()
                m_Start = value
            End Set
        End Property

        Public Property EndPoint As PointF
            Get
                Dim pts = GetPoints()
                Return pts(pts.Length - 1)
            End Get
            Set(value As PointF)
                FixPoints()
                m_End = value
            End Set
        End Property

        Private Sub FixPoints()
            If m_FixedPoints Then Return
            Dim pts = GetPoints()
            m_Start = pts(0)
            m_End = pts(pts.Length - 1)
            m_FixedPoints = True
        End Sub

        ''' <summary>Redraws the link from its start and end points.</summary>
        Public Sub UpdateFromPoints()
            ' This stub only repaints here, unlike MindFusion, where the link's geometry is
            ' recomputed from its control points.
            Invalidate()
        End Sub

        ''' <summary>Redraws the link after the items around it changed.</summary>
        Public Sub UpdateIntersections()
            ' This stub only repaints here. MindFusion recomputes where the link crosses other
            ' links, which the LinkCrossings setting then draws as arcs or cuts.
            Invalidate()
        End Sub

        ''' <summary>The link's route: from node edge to node edge, or between its fixed points.</summary>
        Friend Function GetPoints() As PointF()
            Dim a As PointF = m_Start, b As PointF = m_End
            If Not m_FixedPoints AndAlso m_Origin IsNot Nothing AndAlso m_Destination IsNot Nothing Then
                Dim ca As PointF = m_Origin.GetCenter(), cb As PointF = m_Destination.GetCenter()
                If m_Shape = LinkShape.Cascading Then
                    a = Clip(m_Origin.GetRotatedBounds(), ca, New PointF(cb.X, ca.Y))
                    b = Clip(m_Destination.GetRotatedBounds(), cb, New PointF(cb.X, ca.Y))
                    Return {a, New PointF(cb.X, a.Y), b}
                End If
                a = Clip(m_Origin.GetRotatedBounds(), ca, cb)
                b = Clip(m_Destination.GetRotatedBounds(), cb, ca)
            End If
            Return {a, b}
        End Function

        ''' <summary>Where the segment from the centre of r towards target leaves r.</summary>
        Private Shared Function Clip(r As RectangleF, center As PointF, target As PointF) As PointF
            Dim dx As Single = target.X - center.X, dy As Single = target.Y - center.Y
            If dx = 0 AndAlso dy = 0 Then Return center
            Dim t As Single = Single.MaxValue
            If dx <> 0 Then t = Math.Min(t, r.Width / 2 / Math.Abs(dx))
            If dy <> 0 Then t = Math.Min(t, r.Height / 2 / Math.Abs(dy))
            If t > 1 Then t = 1
            Return New PointF(center.X + dx * t, center.Y + dy * t)
        End Function

        Friend Overrides Function GetBounds() As RectangleF
            Dim pts = GetPoints()
            Return RectangleF.FromLTRB(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y))
        End Function

        Friend Overrides Function IsShown() As Boolean
            Return Visible AndAlso (m_Origin Is Nothing OrElse m_Origin.IsShown()) AndAlso (m_Destination Is Nothing OrElse m_Destination.IsShown())
        End Function

        Friend Overrides Function HitTest(pt As PointF, tolerance As Single) As Boolean
            Dim pts = GetPoints()
            For i As Integer = 0 To pts.Length - 2
                If DistanceToSegment(pt, pts(i), pts(i + 1)) <= tolerance + EffectivePen.Width / 2 Then Return True
            Next
            Return False
        End Function

        Friend Shared Function DistanceToSegment(p As PointF, a As PointF, b As PointF) As Single
            Dim dx As Single = b.X - a.X, dy As Single = b.Y - a.Y
            Dim len2 As Single = dx * dx + dy * dy
            Dim t As Single = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2)))
            Dim qx As Single = a.X + t * dx - p.X, qy As Single = a.Y + t * dy - p.Y
            Return CSng(Math.Sqrt(qx * qx + qy * qy))
        End Function

        Friend Overrides Sub Draw(g As Graphics)
            Dim pts = GetPoints()
            Dim r As RectangleF = GetBounds()
            Using p = GdiPen(r)
                ' Every shape is drawn as straight segments here, so Bezier links come out as
                ' straight lines, where MindFusion draws them as curves.
                g.DrawLines(p, pts)
            End Using
            Dim hp As MFPen = If(HeadPen, Pen)
            Dim n As Integer = pts.Length
            DrawHead(g, HeadShape, pts(n - 1), pts(n - 2), hp, If(HeadBrush, Brush))
            DrawHead(g, BaseShape, pts(0), pts(1), hp, If(BaseBrush, Brush))
            If IntermediateShape IsNot Nothing Then
                Dim m As New PointF((pts(0).X + pts(n - 1).X) / 2, (pts(0).Y + pts(n - 1).Y) / 2)
                Dim dx As Single = pts(n - 1).X - pts(0).X, dy As Single = pts(n - 1).Y - pts(0).Y
                DrawHead(g, IntermediateShape, New PointF(m.X + dx / 20, m.Y + dy / 20), m, hp, If(HeadBrush, Brush))
            End If
            If Text <> "" Then
                Dim c As New PointF((pts(0).X + pts(n - 1).X) / 2, (pts(0).Y + pts(n - 1).Y) / 2)
                Using b = If(EffectiveTextBrush(), New MindFusion.Drawing.SolidBrush(Color.Black)).CreateGdiBrush(r)
                    g.DrawString(Text, Font, b, c, New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far})
                End Using
            End If
        End Sub

        ''' <summary>Draws an arrow head with its tip at tip, pointing away from fromPt.</summary>
        Private Sub DrawHead(g As Graphics, head As Shape, tip As PointF, fromPt As PointF, pen As MFPen, brush As MFBrush)
            If head Is Nothing OrElse head.Outline Is Nothing Then Return
            Dim dx As Single = tip.X - fromPt.X, dy As Single = tip.Y - fromPt.Y
            Dim len As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
            If len = 0 Then Return
            dx /= len : dy /= len
            Dim size As Single = HeadShapeSize + If(pen Is Nothing, 0, pen.Width)
            Dim pts = head.Outline.Select(Function(o) New PointF(tip.X - dx * o.Y / 100 * size - dy * (o.X - 50) / 100 * size,
                                                                tip.Y - dy * o.Y / 100 * size + dx * (o.X - 50) / 100 * size)).ToArray()
            Dim r As RectangleF = RectangleF.FromLTRB(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y))
            Using b = If(brush, New MindFusion.Drawing.SolidBrush(Color.Black)).CreateGdiBrush(r)
                g.FillPolygon(b, pts)
            End Using
            Using p = If(pen, New MFPen(Color.Black)).CreateGdiPen(r)
                g.DrawPolygon(p, pts)
            End Using
        End Sub
    End Class

End Namespace
