' Stand-in for MindFusion Diagramming (WinForms): diagrams, pages of a document, their item
' collections, selection and factory, rendering to a bitmap, and the spring layout.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports MFBrush = MindFusion.Drawing.Brush

Namespace MindFusion.Diagramming

    Public Class DiagramNodeCollection
        Inherits Collection(Of DiagramNode)
        Private ReadOnly m_Diagram As Diagram
        Friend Sub New(diagram As Diagram)
            m_Diagram = diagram
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As DiagramNode)
            If item Is Nothing OrElse Contains(item) Then Return
            If item.m_Parent IsNot Nothing AndAlso item.m_Parent IsNot m_Diagram Then item.m_Parent.Nodes.Remove(item)
            MyBase.InsertItem(index, item)
            m_Diagram.ItemAdded(item)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item As DiagramNode = Me(index)
            MyBase.RemoveItem(index)
            m_Diagram.NodeRemoved(item)
        End Sub
    End Class

    Public Class DiagramLinkCollection
        Inherits Collection(Of DiagramLink)
        Private ReadOnly m_Diagram As Diagram
        Friend Sub New(diagram As Diagram)
            m_Diagram = diagram
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As DiagramLink)
            If item Is Nothing OrElse Contains(item) Then Return
            MyBase.InsertItem(index, item)
            m_Diagram.ItemAdded(item)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item As DiagramLink = Me(index)
            MyBase.RemoveItem(index)
            m_Diagram.LinkRemoved(item)
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly m_Diagram As Diagram
        Private ReadOnly m_Items As New List(Of DiagramItem)
        Friend Sub New(diagram As Diagram)
            m_Diagram = diagram
        End Sub
        Public Property AllowMultipleSelection As Boolean = True
        Public ReadOnly Property Items As List(Of DiagramItem)
            Get
                Return New List(Of DiagramItem)(m_Items)
            End Get
        End Property
        Public ReadOnly Property Nodes As List(Of DiagramNode)
            Get
                Return m_Items.OfType(Of DiagramNode).ToList()
            End Get
        End Property
        Public ReadOnly Property Links As List(Of DiagramLink)
            Get
                Return m_Items.OfType(Of DiagramLink).ToList()
            End Get
        End Property
        Public Function Contains(item As DiagramItem) As Boolean
            Return m_Items.Contains(item)
        End Function
        Public Sub AddItem(item As DiagramItem)
            If item Is Nothing OrElse m_Items.Contains(item) Then Return
            If Not AllowMultipleSelection Then Clear()
            m_Items.Add(item)
            m_Diagram.Raise("SelectionChanged", EventArgs.Empty)
        End Sub
        Public Sub RemoveItem(item As DiagramItem)
            If Not m_Items.Remove(item) Then Return
            If m_Diagram.ActiveItem Is item Then m_Diagram.m_ActiveItem = Nothing
            If TypeOf item Is DiagramNode Then m_Diagram.Raise("NodeDeselected", New NodeEventArgs(CType(item, DiagramNode)))
            m_Diagram.Raise("SelectionChanged", EventArgs.Empty)
        End Sub
        Public Sub Clear()
            If m_Items.Count = 0 Then Return
            Dim old = m_Items.ToList()
            m_Items.Clear()
            m_Diagram.m_ActiveItem = Nothing
            For Each n In old.OfType(Of DiagramNode)
                m_Diagram.Raise("NodeDeselected", New NodeEventArgs(n))
            Next
            m_Diagram.Raise("SelectionChanged", EventArgs.Empty)
        End Sub
    End Class

    Public Class Factory
        Private ReadOnly m_Diagram As Diagram
        Friend Sub New(diagram As Diagram)
            m_Diagram = diagram
        End Sub
        Public Function CreateShapeNode(x As Single, y As Single, width As Single, height As Single, shape As Shape) As ShapeNode
            Dim node As New ShapeNode(m_Diagram) With {.Shape = shape, .Bounds = New RectangleF(x, y, width, height)}
            m_Diagram.Nodes.Add(node)
            Return node
        End Function
        Public Function CreateShapeNode(x As Single, y As Single, width As Single, height As Single) As ShapeNode
            Return CreateShapeNode(x, y, width, height, m_Diagram.DefaultShape)
        End Function
        Public Function CreateDiagramLink(origin As DiagramNode, destination As DiagramNode) As DiagramLink
            Dim link As New DiagramLink(m_Diagram, origin, destination)
            m_Diagram.Links.Add(link)
            Return link
        End Function
        Public Function CreateGroup(mainItem As DiagramItem) As Group
            Return New Group(mainItem)
        End Function
    End Class

    Public Class Diagram
        Friend ReadOnly m_Items As New List(Of DiagramItem)
        Friend m_ActiveItem As DiagramItem
        Friend m_Document As DiagramDocument
        ''' <summary>True while the view drags items (containers grow only when they are dropped).</summary>
        Friend m_Dragging As Boolean
        Private m_Bounds As New RectangleF(0, 0, 210, 297)
        Private m_BackBrush As MFBrush
        Private m_ShowGrid As Boolean
        Private m_GridStyle As GridStyle

        ''' <summary>Raised whenever something drawn on the diagram changes.</summary>
        Friend Event Repaint As EventHandler

        Public Sub New()
            Nodes = New DiagramNodeCollection(Me)
            Links = New DiagramLinkCollection(Me)
            Selection = New Selection(Me)
            Factory = New Factory(Me)
        End Sub

        Public ReadOnly Property Nodes As DiagramNodeCollection
        Public ReadOnly Property Links As DiagramLinkCollection
        Public ReadOnly Property Selection As Selection
        Public ReadOnly Property Factory As Factory
        ''' <summary>All items in Z order (bottom first).</summary>
        Public ReadOnly Property Items As List(Of DiagramItem)
            Get
                Return New List(Of DiagramItem)(m_Items)
            End Get
        End Property

        Public Property MeasureUnit As MeasureUnit = MeasureUnit.Millimeter
        Public Property AutoResize As AutoResize = AutoResize.RightAndDown
        Public Property ShadowsStyle As ShadowsStyle
        Public Property SelectionOnTop As Boolean
        Public Property SelectAfterCreate As Boolean = True
        Public Property TextFormat As StringFormat = New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        Public Property RestrictItemsToBounds As RestrictToBounds
        Public Property AdjustmentHandlesSize As Single = 2
        Public Property AutoSnapLinks As Boolean
        Public Property ToolTip As String = ""
        Public Property ContainerCaptionHeight As Single = 17
        Public Property ContainerCaption As String = "Container"
        Public Property DefaultShape As Shape = Shapes.Rectangle
        Public Property Theme As Theme
        Public Property LinkCrossings As LinkCrossings
        Public Property CrossingRadius As Single = 5
        Public Property AutoAlignNodes As Boolean
        Public Property AutoAlignDistance As Single = 10
        Public Property AlignToGrid As Boolean
        Public Property GridSizeX As Single = 4
        Public Property GridSizeY As Single = 4
        Public Property GridColor As Color = Color.FromArgb(140, 140, 150)
        Public Property LinkShape As LinkShape = LinkShape.Polyline
        Public Property LinkSegments As Integer = 1
        Public Property Font As Font = SystemFonts.DefaultFont

        Public Property ShowGrid As Boolean
            Get
                Return m_ShowGrid
            End Get
            Set(value As Boolean)
                m_ShowGrid = value
                Invalidate()
            End Set
        End Property
        Public Property GridStyle As GridStyle
            Get
                Return m_GridStyle
            End Get
            Set(value As GridStyle)
                m_GridStyle = value
                Invalidate()
            End Set
        End Property
        Public Property BackBrush As MFBrush
            Get
                Return m_BackBrush
            End Get
            Set(value As MFBrush)
                m_BackBrush = value
                Invalidate()
            End Set
        End Property

        Public Property Bounds As RectangleF
            Get
                Return m_Bounds
            End Get
            Set(value As RectangleF)
                If value = m_Bounds Then Return
                m_Bounds = value
                Raise("BoundsChanged", EventArgs.Empty)
                Invalidate()
            End Set
        End Property

        ''' <summary>The item most recently made current; setting it selects the item.</summary>
        Public Property ActiveItem As DiagramItem
            Get
                Return m_ActiveItem
            End Get
            Set(value As DiagramItem)
                ' Selected once active (below), so the selection's change is told with the item already active.
                Dim toSelect As Boolean = value IsNot Nothing AndAlso Not Selection.Contains(value)
                If Not toSelect AndAlso value Is m_ActiveItem Then Return
                If toSelect AndAlso Not Selection.AllowMultipleSelection Then Selection.Clear()
                m_ActiveItem = value
                If TypeOf value Is DiagramNode Then
                    Raise("NodeActivated", New NodeEventArgs(CType(value, DiagramNode)))
                ElseIf TypeOf value Is DiagramLink Then
                    Raise("LinkActivated", New LinkEventArgs(CType(value, DiagramLink)))
                End If
                Invalidate()
                If toSelect Then Selection.AddItem(value)
            End Set
        End Property

        ''' <summary>Device pixels per document unit at 100% zoom.</summary>
        Public ReadOnly Property PixelsPerUnit As Single
            Get
                Select Case MeasureUnit
                    Case MeasureUnit.Pixel : Return 1
                    Case MeasureUnit.Inch : Return 96
                    Case MeasureUnit.Point : Return 96 / 72.0F
                    Case MeasureUnit.Centimeter : Return 96 / 2.54F
                    Case Else : Return 96 / 25.4F
                End Select
            End Get
        End Property

        ''' <summary>The first node whose Tag is the given object (Nothing when none).</summary>
        Public Function FindNode(tag As Object) As DiagramNode
            If tag Is Nothing Then Return Nothing
            Return Nodes.FirstOrDefault(Function(n) n.Tag IsNot Nothing AndAlso n.Tag.Equals(tag))
        End Function

        Public Function FindLink(tag As Object) As DiagramLink
            If tag Is Nothing Then Return Nothing
            Return Links.FirstOrDefault(Function(l) l.Tag IsNot Nothing AndAlso l.Tag.Equals(tag))
        End Function

        ''' <summary>The topmost shown item at the point; unlocked items win over locked ones.</summary>
        Public Function GetItemAt(pt As PointF, Optional tolerance As Single = 2) As DiagramItem
            Dim lockedHit As DiagramItem = Nothing
            For i As Integer = m_Items.Count - 1 To 0 Step -1
                Dim it As DiagramItem = m_Items(i)
                If it.IsShown() AndAlso it.HitTest(pt, tolerance) Then
                    If Not it.Locked Then Return it
                    If lockedHit Is Nothing Then lockedHit = it
                End If
            Next
            Return lockedHit
        End Function

        ''' <summary>The rectangle around all shown items (empty when there are none).</summary>
        Public Function GetContentBounds() As RectangleF
            Dim result As RectangleF = RectangleF.Empty
            For Each it In m_Items
                If it.IsShown() Then
                    Dim b As RectangleF = it.GetBounds()
                    result = If(result.IsEmpty, b, RectangleF.Union(result, b))
                End If
            Next
            Return result
        End Function

        ''' <summary>Fits the diagram bounds to its items plus a margin.</summary>
        Public Sub ResizeToFitItems(margin As Single, Optional allowShrink As Boolean = True)
            Dim c As RectangleF = GetContentBounds()
            If c.IsEmpty Then Return
            c.Inflate(margin, margin)
            Bounds = If(allowShrink, c, RectangleF.Union(m_Bounds, c))
        End Sub

        ''' <summary>Grows the diagram bounds (as AutoResize allows) so the item fits inside.</summary>
        Public Sub ResizeToFitItem(item As DiagramItem)
            If item Is Nothing OrElse AutoResize = AutoResize.None Then Return
            Dim b As RectangleF = item.GetBounds()
            Dim r As RectangleF = m_Bounds
            Dim right As Single = Math.Max(r.Right, b.Right), bottom As Single = Math.Max(r.Bottom, b.Bottom)
            Dim left As Single = r.Left, top As Single = r.Top
            If AutoResize = AutoResize.AllDirections Then
                left = Math.Min(left, b.Left)
                top = Math.Min(top, b.Top)
            End If
            Bounds = RectangleF.FromLTRB(left, top, right, bottom)
        End Sub

        Public Sub Arrange(layout As Layout.SpringLayout)
            layout.Arrange(Me)
        End Sub

        ''' <summary>Renders the whole diagram at 100% to a bitmap.</summary>
        Public Function CreateImage() As Image
            Return CreateImage(m_Bounds, 100)
        End Function

        ''' <summary>Renders the given part of the diagram at the given zoom (percent) to a bitmap.</summary>
        Public Function CreateImage(clipRect As RectangleF, zoomFactor As Single) As Image
            Dim scale As Single = PixelsPerUnit * zoomFactor / 100
            Dim bmp As New Bitmap(Math.Max(1, CInt(Math.Ceiling(clipRect.Width * scale))), Math.Max(1, CInt(Math.Ceiling(clipRect.Height * scale))))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.Clear(Color.White)
                g.ScaleTransform(scale, scale)
                g.TranslateTransform(-clipRect.X, -clipRect.Y)
                Draw(g, clipRect)
            End Using
            Return bmp
        End Function

        ''' <summary>Paints the background, grid and shown items within the visible rectangle.</summary>
        Friend Sub Draw(g As Graphics, visible As RectangleF)
            Using b = If(m_BackBrush, New MindFusion.Drawing.SolidBrush(Color.White)).CreateGdiBrush(m_Bounds)
                g.FillRectangle(b, m_Bounds)
            End Using
            If m_ShowGrid AndAlso GridSizeX > 0 AndAlso GridSizeY > 0 Then DrawGrid(g, RectangleF.Intersect(visible, m_Bounds))
            Dim ordered As IEnumerable(Of DiagramItem) = m_Items
            If SelectionOnTop Then ordered = m_Items.Where(Function(i) Not i.Selected).Concat(m_Items.Where(Function(i) i.Selected))
            For Each it In ordered.ToList()
                If it.IsShown() AndAlso it.GetBounds().IntersectsWith(RectangleF.Inflate(visible, 20, 20)) Then it.Draw(g)
            Next
        End Sub

        Private Sub DrawGrid(g As Graphics, r As RectangleF)
            If r.IsEmpty OrElse (r.Width / GridSizeX) * (r.Height / GridSizeY) > 200000 Then Return
            Dim x0 As Single = CSng(Math.Ceiling(r.Left / GridSizeX)) * GridSizeX
            Dim y0 As Single = CSng(Math.Ceiling(r.Top / GridSizeY)) * GridSizeY
            Using p As New System.Drawing.Pen(GridColor, 0), b As New System.Drawing.SolidBrush(GridColor)
                If m_GridStyle = GridStyle.Lines Then
                    For x As Single = x0 To r.Right Step GridSizeX
                        g.DrawLine(p, x, r.Top, x, r.Bottom)
                    Next
                    For y As Single = y0 To r.Bottom Step GridSizeY
                        g.DrawLine(p, r.Left, y, r.Right, y)
                    Next
                Else
                    Dim d As Single = 1 / Math.Max(0.01F, g.Transform.Elements(0))
                    For x As Single = x0 To r.Right Step GridSizeX
                        For y As Single = y0 To r.Bottom Step GridSizeY
                            g.FillRectangle(b, x, y, d, d)
                        Next
                    Next
                End If
            End Using
        End Sub

        Friend Sub Invalidate()
            RaiseEvent Repaint(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Handlers are reached only through the owning DiagramDocument, so a Diagram used alone,
        ''' or a page not yet added to a document, raises no events at all; in MindFusion the
        ''' Diagram class itself exposes NodeCreated, SelectionChanged, BoundsChanged and the other
        ''' events.
        ''' </summary>
        Friend Sub Raise(eventName As String, e As EventArgs)
            If m_Document IsNot Nothing Then m_Document.RaiseDiagramEvent(eventName, Me, e)
        End Sub

        Friend Sub ItemAdded(item As DiagramItem)
            If item.m_Parent IsNot Nothing AndAlso item.m_Parent IsNot Me Then
                If TypeOf item Is DiagramLink Then item.m_Parent.Links.Remove(CType(item, DiagramLink))
            End If
            item.m_Parent = Me
            If Not m_Items.Contains(item) Then m_Items.Add(item)
            Invalidate()
        End Sub

        ''' <summary>A removed node takes its links, its auto-deleted attached items and its container place with it.</summary>
        Friend Sub NodeRemoved(node As DiagramNode)
            ItemRemoved(node)
            ' The node's own links go with it; links of other nodes ending here are left loose at their last point.
            For Each l In node.m_Outgoing.ToList()
                Links.Remove(l)
            Next
            ' Incoming links whose origin is still on this diagram survive the node's removal with
            ' no destination, whereas MindFusion deletes every link attached to a removed node.
            For Each l In node.m_Incoming.ToList()
                If l.Origin Is Nothing OrElse l.Origin.m_Parent IsNot Me Then
                    Links.Remove(l)
                Else
                    l.EndPoint = l.EndPoint
                    l.Destination = Nothing
                    l.m_FixedPoints = True
                End If
            Next
            If node.m_Container IsNot Nothing Then node.m_Container.Remove(node)
            Dim container As ContainerNode = TryCast(node, ContainerNode)
            If container IsNot Nothing Then
                For Each ch In container.Children
                    container.Remove(ch)
                Next
            End If
            If node.MasterGroup IsNot Nothing Then node.MasterGroup.Detach(node)
            If node.SubordinateGroup IsNot Nothing AndAlso node.SubordinateGroup.AutoDeleteItems Then
                For Each a In node.SubordinateGroup.AttachedItems
                    If TypeOf a Is DiagramNode Then Nodes.Remove(CType(a, DiagramNode)) Else Links.Remove(CType(a, DiagramLink))
                Next
            End If
        End Sub

        Friend Sub LinkRemoved(link As DiagramLink)
            ItemRemoved(link)
            Dim pts = link.GetPoints()
            link.m_Start = pts(0)
            link.m_End = pts(pts.Length - 1)
            link.Origin = Nothing
            link.Destination = Nothing
        End Sub

        Private Sub ItemRemoved(item As DiagramItem)
            If Selection.Contains(item) Then Selection.RemoveItem(item)
            If m_ActiveItem Is item Then m_ActiveItem = Nothing
            m_Items.Remove(item)
            Invalidate()
            item.m_Parent = Nothing
        End Sub
    End Class

    Public Class DiagramPage
        Inherits Diagram
        Private m_Title As String = ""
        Public Sub New()
        End Sub
        Public Sub New(title As String)
            m_Title = title
        End Sub
        Public Property Title As String
            Get
                Return m_Title
            End Get
            Set(value As String)
                m_Title = value
                If m_Document IsNot Nothing Then m_Document.Pages.PageChanged()
            End Set
        End Property
    End Class

    Public Class DiagramPageCollection
        Inherits Collection(Of DiagramPage)
        Private ReadOnly m_Document As DiagramDocument
        Friend Event Changed As EventHandler
        Friend Sub New(document As DiagramDocument)
            m_Document = document
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As DiagramPage)
            If item Is Nothing OrElse Contains(item) Then Return
            MyBase.InsertItem(index, item)
            item.m_Document = m_Document
            PageChanged()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item As DiagramPage = Me(index)
            MyBase.RemoveItem(index)
            item.m_Document = Nothing
            PageChanged()
        End Sub
        Friend Sub PageChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A set of diagram pages; the events of every page are raised here.</summary>
    Public Class DiagramDocument
        Public Sub New()
            Pages = New DiagramPageCollection(Me)
        End Sub

        Public ReadOnly Property Pages As DiagramPageCollection

        Public Event NodeCreated As EventHandler(Of NodeEventArgs)
        Public Event NodeClicked As EventHandler(Of NodeEventArgs)
        Public Event NodeDoubleClicked As EventHandler(Of NodeEventArgs)
        Public Event NodeModified As EventHandler(Of NodeEventArgs)
        Public Event NodeActivated As EventHandler(Of NodeEventArgs)
        Public Event NodeDeselected As EventHandler(Of NodeEventArgs)
        Public Event ContainerFolded As EventHandler(Of NodeEventArgs)
        Public Event ContainerUnfolded As EventHandler(Of NodeEventArgs)
        Public Event NodeStartModifying As EventHandler(Of NodeValidationEventArgs)
        Public Event LinkCreated As EventHandler(Of LinkEventArgs)
        Public Event LinkDeleting As EventHandler(Of LinkValidationEventArgs)
        Public Event LinkStartModifying As EventHandler(Of LinkValidationEventArgs)
        Public Event LinkDoubleClicked As EventHandler(Of LinkEventArgs)
        Public Event LinkModified As EventHandler(Of LinkEventArgs)
        Public Event LinkActivated As EventHandler(Of LinkEventArgs)
        Public Event LinkClicked As EventHandler(Of LinkEventArgs)
        Public Event ContainerChildAdded As EventHandler(Of ContainerChildEventArgs)
        Public Event ContainerChildRemoved As EventHandler(Of ContainerChildEventArgs)
        Public Event SelectionModified As EventHandler(Of SelectionEventArgs)
        Public Event DoubleClicked As EventHandler(Of DiagramEventArgs)
        Public Event BoundsChanged As EventHandler
        Public Event SelectionChanged As EventHandler

        Friend Sub RaiseDiagramEvent(name As String, sender As Diagram, e As EventArgs)
            Select Case name
                Case "NodeCreated" : RaiseEvent NodeCreated(sender, CType(e, NodeEventArgs))
                Case "NodeClicked" : RaiseEvent NodeClicked(sender, CType(e, NodeEventArgs))
                Case "NodeDoubleClicked" : RaiseEvent NodeDoubleClicked(sender, CType(e, NodeEventArgs))
                Case "NodeModified" : RaiseEvent NodeModified(sender, CType(e, NodeEventArgs))
                Case "NodeActivated" : RaiseEvent NodeActivated(sender, CType(e, NodeEventArgs))
                Case "NodeDeselected" : RaiseEvent NodeDeselected(sender, CType(e, NodeEventArgs))
                Case "ContainerFolded" : RaiseEvent ContainerFolded(sender, CType(e, NodeEventArgs))
                Case "ContainerUnfolded" : RaiseEvent ContainerUnfolded(sender, CType(e, NodeEventArgs))
                Case "NodeStartModifying" : RaiseEvent NodeStartModifying(sender, CType(e, NodeValidationEventArgs))
                Case "LinkCreated" : RaiseEvent LinkCreated(sender, CType(e, LinkEventArgs))
                Case "LinkDeleting" : RaiseEvent LinkDeleting(sender, CType(e, LinkValidationEventArgs))
                Case "LinkStartModifying" : RaiseEvent LinkStartModifying(sender, CType(e, LinkValidationEventArgs))
                Case "LinkDoubleClicked" : RaiseEvent LinkDoubleClicked(sender, CType(e, LinkEventArgs))
                Case "LinkModified" : RaiseEvent LinkModified(sender, CType(e, LinkEventArgs))
                Case "LinkActivated" : RaiseEvent LinkActivated(sender, CType(e, LinkEventArgs))
                Case "LinkClicked" : RaiseEvent LinkClicked(sender, CType(e, LinkEventArgs))
                Case "ContainerChildAdded" : RaiseEvent ContainerChildAdded(sender, CType(e, ContainerChildEventArgs))
                Case "ContainerChildRemoved" : RaiseEvent ContainerChildRemoved(sender, CType(e, ContainerChildEventArgs))
                Case "SelectionModified" : RaiseEvent SelectionModified(sender, CType(e, SelectionEventArgs))
                Case "DoubleClicked" : RaiseEvent DoubleClicked(sender, CType(e, DiagramEventArgs))
                Case "BoundsChanged" : RaiseEvent BoundsChanged(sender, e)
                Case "SelectionChanged" : RaiseEvent SelectionChanged(sender, e)
            End Select
        End Sub
    End Class

End Namespace

Namespace MindFusion.Diagramming.Layout

    ''' <summary>Force-directed layout: linked nodes pull together, all nodes push apart.</summary>
    Public Class SpringLayout
        Public Property IterationCount As Integer = 100
        Public Property NodeDistance As Single = 50

        ''' <summary>Moves the free nodes (not locked, not attached to another item) of the diagram.</summary>
        Public Function Arrange(diagram As Diagram) As Boolean
            Dim nodes As List(Of DiagramNode) = diagram.Nodes.Where(Function(n) n.Visible AndAlso Not n.Locked AndAlso n.MasterGroup Is Nothing AndAlso ContainerNode.GetContainer(n) Is Nothing).ToList()
            If nodes.Count < 2 Then Return False
            Dim index As New Dictionary(Of DiagramNode, Integer)
            For i As Integer = 0 To nodes.Count - 1
                index(nodes(i)) = i
            Next
            Dim edges As New List(Of Tuple(Of Integer, Integer))
            For Each l In diagram.Links
                Dim a As Integer = FreeIndex(l.Origin, index), b As Integer = FreeIndex(l.Destination, index)
                If a >= 0 AndAlso b >= 0 AndAlso a <> b Then edges.Add(Tuple.Create(a, b))
            Next
            Dim pos As PointF() = nodes.Select(Function(n) n.GetCenter()).ToArray()
            Dim k As Double = Math.Max(1, NodeDistance)
            Dim temperature As Double = k * 2
            Dim rnd As New Random(1)
            For iter As Integer = 1 To Math.Max(1, IterationCount)
                Dim dx(nodes.Count - 1), dy(nodes.Count - 1) As Double
                For i As Integer = 0 To nodes.Count - 1
                    For j As Integer = i + 1 To nodes.Count - 1
                        Dim ex As Double = pos(i).X - pos(j).X, ey As Double = pos(i).Y - pos(j).Y
                        If ex = 0 AndAlso ey = 0 Then ex = rnd.NextDouble() - 0.5 : ey = rnd.NextDouble() - 0.5
                        Dim d2 As Double = Math.Max(0.01, ex * ex + ey * ey), f As Double = k * k / d2
                        dx(i) += ex * f : dy(i) += ey * f : dx(j) -= ex * f : dy(j) -= ey * f
                    Next
                Next
                For Each e In edges
                    Dim ex As Double = pos(e.Item1).X - pos(e.Item2).X, ey As Double = pos(e.Item1).Y - pos(e.Item2).Y
                    Dim d As Double = Math.Sqrt(ex * ex + ey * ey), f As Double = d / k
                    dx(e.Item1) -= ex * f : dy(e.Item1) -= ey * f : dx(e.Item2) += ex * f : dy(e.Item2) += ey * f
                Next
                For i As Integer = 0 To nodes.Count - 1
                    Dim d As Double = Math.Sqrt(dx(i) * dx(i) + dy(i) * dy(i))
                    If d > 0 Then
                        Dim s As Double = Math.Min(d, temperature) / d
                        pos(i) = New PointF(CSng(pos(i).X + dx(i) * s), CSng(pos(i).Y + dy(i) * s))
                    End If
                Next
                temperature = Math.Max(0.5, temperature * 0.97)
            Next
            ' Keep the arrangement where the diagram starts.
            Dim r As RectangleF = diagram.Bounds
            Dim minX As Single = nodes.Select(Function(n, i) pos(i).X - n.Bounds.Width / 2).Min()
            Dim minY As Single = nodes.Select(Function(n, i) pos(i).Y - n.Bounds.Height / 2).Min()
            For i As Integer = 0 To nodes.Count - 1
                Dim n As DiagramNode = nodes(i)
                n.Move(pos(i).X - n.Bounds.Width / 2 - minX + r.X + 20, pos(i).Y - n.Bounds.Height / 2 - minY + r.Y + 20)
            Next
            If diagram.AutoResize <> AutoResize.None Then diagram.ResizeToFitItems(20, False)
            Return True
        End Function

        ''' <summary>The layout index of a node, or of the item it is attached to.</summary>
        Private Shared Function FreeIndex(n As DiagramNode, index As Dictionary(Of DiagramNode, Integer)) As Integer
            While n IsNot Nothing
                Dim i As Integer
                If index.TryGetValue(n, i) Then Return i
                n = TryCast(n.MasterGroup?.MainItem, DiagramNode)
            End While
            Return -1
        End Function
    End Class

End Namespace
