' Stand-in for MindFusion Diagramming's WinForms controls: the diagram view (paint, select, move,
' draw shapes/containers/links, zoom and scroll), the tabbed view over a document's pages, the
' ruler, the overview and the zoom control.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports MindFusion.Diagramming

Namespace MindFusion.Common
    ''' <summary>Something a ZoomControl can zoom.</summary>
    Public Interface IZoomTarget
        ''' <summary>
        ''' DiagramView draws its Diagram scaled by zoom percent times the diagram's pixels per unit
        ''' and offset by a scroll position, which ScrollTo keeps inside the diagram bounds. It
        ''' handles the mouse through a mode string: mouse down sets the mode, mouse moves act on it
        ''' once the mouse has gone more than 3 pixels, and mouse up finishes it by raising the
        ''' diagram's named events. TabbedDiagramView swaps its Diagram for the chosen page and
        ''' rebuilds its tab buttons whenever the document's pages change. Ruler, Overview and
        ''' ZoomControl follow a view through its ViewportChanged, Invalidated or ZoomChanged
        ''' events, repaint from its Viewport, DocToClient and ZoomFactor, and scroll or zoom it
        ''' back.
        ''' </summary>
        Property ZoomFactor As Single
        Event ZoomChanged As EventHandler
    End Interface
End Namespace

Namespace MindFusion.Diagramming.WinForms

    Public Enum TabAlignment
        Top = 0
        Bottom
    End Enum

    Public Class DiagramView
        Inherits Control
        Implements MindFusion.Common.IZoomTarget

        Private m_Diagram As Diagram
        Private m_Zoom As Single = 100
        Private m_ScrollX, m_ScrollY As Single
        Private ReadOnly m_HScroll As New HScrollBar() With {.Dock = DockStyle.Bottom}
        Private ReadOnly m_VScroll As New VScrollBar() With {.Dock = DockStyle.Right}
        Private ReadOnly m_Tip As New ToolTip()
        Private m_UpdatingBars As Boolean
        ' mouse state
        Private m_DownPt As Point
        Private m_DownDoc As PointF
        Private m_DownButton As MouseButtons
        Private m_Mode As String = ""
        Private m_DragItem As DiagramItem
        Private m_Moved As Boolean
        Private m_MovedNodes As List(Of DiagramNode)
        Private m_LastDoc As PointF
        Private m_LinkEnd As Integer
        Private m_Rubber As RectangleF

        Public Event ZoomChanged As EventHandler Implements MindFusion.Common.IZoomTarget.ZoomChanged
        ''' <summary>Raised when the view scrolls or zooms.</summary>
        Public Event ViewportChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.AppWorkspace
            Controls.Add(m_HScroll)
            Controls.Add(m_VScroll)
            AddHandler m_HScroll.Scroll, Sub() If Not m_UpdatingBars Then ScrollTo(m_HScroll.Value, m_ScrollY)
            AddHandler m_VScroll.Scroll, Sub() If Not m_UpdatingBars Then ScrollTo(m_ScrollX, m_VScroll.Value)
        End Sub

        Public Property LicenseKey As String
        Public Property Behavior As Behavior = Behavior.Modify
        Public Property DelKeyAction As DelKeyAction = DelKeyAction.DeleteSelectedItems
        Public Property RightButtonActions As MouseButtonActions = MouseButtonActions.Pan

        Public Property Diagram As Diagram
            Get
                Return m_Diagram
            End Get
            Set(value As Diagram)
                If value Is m_Diagram Then Return
                If m_Diagram IsNot Nothing Then RemoveHandler m_Diagram.Repaint, AddressOf DiagramRepaint
                m_Diagram = value
                If value IsNot Nothing Then
                    AddHandler value.Repaint, AddressOf DiagramRepaint
                    m_ScrollX = value.Bounds.X
                    m_ScrollY = value.Bounds.Y
                End If
                UpdateScrollBars()
                Invalidate()
                RaiseEvent ViewportChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub DiagramRepaint(sender As Object, e As EventArgs)
            UpdateScrollBars()
            Invalidate()
        End Sub

        ''' <summary>Zoom in percent.</summary>
        Public Property ZoomFactor As Single Implements MindFusion.Common.IZoomTarget.ZoomFactor
            Get
                Return m_Zoom
            End Get
            Set(value As Single)
                value = Math.Max(5, Math.Min(1000, value))
                If value = m_Zoom Then Return
                m_Zoom = value
                ScrollTo(m_ScrollX, m_ScrollY)
                RaiseEvent ZoomChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property ScrollX As Single
            Get
                Return m_ScrollX
            End Get
        End Property
        Public ReadOnly Property ScrollY As Single
            Get
                Return m_ScrollY
            End Get
        End Property

        ''' <summary>Client pixels per document unit.</summary>
        Private ReadOnly Property ZoomScale As Single
            Get
                Return m_Zoom / 100 * If(m_Diagram Is Nothing, 1, m_Diagram.PixelsPerUnit)
            End Get
        End Property

        Private ReadOnly Property ViewSize As Size
            Get
                Return New Size(Math.Max(1, ClientSize.Width - If(m_VScroll.Visible, m_VScroll.Width, 0)), Math.Max(1, ClientSize.Height - If(m_HScroll.Visible, m_HScroll.Height, 0)))
            End Get
        End Property

        ''' <summary>The part of the diagram shown, in document units.</summary>
        Public ReadOnly Property Viewport As RectangleF
            Get
                Return New RectangleF(m_ScrollX, m_ScrollY, ViewSize.Width / ZoomScale, ViewSize.Height / ZoomScale)
            End Get
        End Property

        Public Function ClientToDoc(pt As Point) As PointF
            Return New PointF(m_ScrollX + pt.X / ZoomScale, m_ScrollY + pt.Y / ZoomScale)
        End Function

        Public Function DocToClient(pt As PointF) As Point
            Return New Point(CInt((pt.X - m_ScrollX) * ZoomScale), CInt((pt.Y - m_ScrollY) * ZoomScale))
        End Function

        ''' <summary>Scrolls so the given document point is the top-left of the view, kept within the diagram.</summary>
        Public Sub ScrollTo(x As Single, y As Single)
            If m_Diagram IsNot Nothing Then
                Dim b As RectangleF = m_Diagram.Bounds, v As RectangleF = Viewport
                x = Math.Max(b.Left, Math.Min(x, Math.Max(b.Left, b.Right - v.Width)))
                y = Math.Max(b.Top, Math.Min(y, Math.Max(b.Top, b.Bottom - v.Height)))
            End If
            m_ScrollX = x
            m_ScrollY = y
            UpdateScrollBars()
            Invalidate()
            RaiseEvent ViewportChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub ZoomIn()
            ZoomFactor = m_Zoom * 1.25F
        End Sub

        Public Sub ZoomOut()
            ZoomFactor = m_Zoom / 1.25F
        End Sub

        ''' <summary>Zooms and scrolls so the rectangle (document units) fills the view.</summary>
        Public Sub ZoomToRect(rect As RectangleF)
            If m_Diagram Is Nothing OrElse rect.Width <= 0 OrElse rect.Height <= 0 Then Return
            Dim vs As Size = ViewSize
            ZoomFactor = Math.Min(vs.Width / rect.Width, vs.Height / rect.Height) / m_Diagram.PixelsPerUnit * 100
            Dim v As RectangleF = Viewport
            ScrollTo(rect.X + (rect.Width - v.Width) / 2, rect.Y + (rect.Height - v.Height) / 2)
        End Sub

        ''' <summary>Zooms so all the items fit in the view.</summary>
        Public Sub ZoomToFit()
            If m_Diagram Is Nothing Then Return
            Dim c As RectangleF = m_Diagram.GetContentBounds()
            If c.IsEmpty Then c = m_Diagram.Bounds
            c.Inflate(5, 5)
            ZoomToRect(c)
        End Sub

        ''' <summary>Scrolls so the item is shown, centring it when it lies outside the view.</summary>
        Public Sub BringIntoView(item As DiagramItem)
            If item Is Nothing Then Return
            Dim b As RectangleF = item.GetBounds(), v As RectangleF = Viewport
            If v.Contains(b) Then Return
            ScrollTo(b.X + b.Width / 2 - v.Width / 2, b.Y + b.Height / 2 - v.Height / 2)
        End Sub

        Private Sub UpdateScrollBars()
            If m_Diagram Is Nothing Then
                m_HScroll.Visible = False
                m_VScroll.Visible = False
                Return
            End If
            m_UpdatingBars = True
            Dim b As RectangleF = m_Diagram.Bounds, v As RectangleF = Viewport
            SetBar(m_HScroll, b.Left, b.Right, v.Width, m_ScrollX)
            SetBar(m_VScroll, b.Top, b.Bottom, v.Height, m_ScrollY)
            m_UpdatingBars = False
        End Sub

        Private Shared Sub SetBar(bar As ScrollBar, min As Single, max As Single, page As Single, value As Single)
            bar.Visible = max - min > page + 0.5
            If Not bar.Visible Then Return
            bar.Minimum = CInt(Math.Floor(min))
            bar.Maximum = CInt(Math.Ceiling(max))
            bar.LargeChange = Math.Max(1, CInt(page))
            bar.SmallChange = Math.Max(1, CInt(page / 10))
            bar.Value = Math.Max(bar.Minimum, Math.Min(bar.Maximum, CInt(value)))
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            If m_Diagram IsNot Nothing Then ScrollTo(m_ScrollX, m_ScrollY)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If m_Diagram Is Nothing Then Return
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.ScaleTransform(ZoomScale, ZoomScale)
            g.TranslateTransform(-m_ScrollX, -m_ScrollY)
            m_Diagram.Draw(g, Viewport)
            Dim px As Single = 1 / ZoomScale
            Using sel As New Pen(Color.FromArgb(40, 80, 200), 0) With {.DashStyle = DashStyle.Dash}, hb As New SolidBrush(Color.White)
                For Each it In m_Diagram.Selection.Items
                    Dim n As DiagramNode = TryCast(it, DiagramNode)
                    If n IsNot Nothing AndAlso n.HandlesStyle <> HandlesStyle.Invisible Then
                        Dim r As RectangleF = n.GetRotatedBounds()
                        g.DrawRectangle(sel, r.X, r.Y, r.Width, r.Height)
                        ' Only a bottom-right resize handle is drawn here, and OnMouseDown resizes
                        ' only from that corner. MindFusion's nodes offer handles on every side
                        ' and corner, plus a rotation handle, when EnabledHandles allows them.
                        If (n.EnabledHandles And AdjustmentHandles.ResizeBottomRight) <> 0 Then
                            Dim hs As Single = 6 * px
                            g.FillRectangle(hb, r.Right - hs / 2, r.Bottom - hs / 2, hs, hs)
                            g.DrawRectangle(sel, r.Right - hs / 2, r.Bottom - hs / 2, hs, hs)
                        End If
                    ElseIf TypeOf it Is DiagramLink Then
                        For Each p In CType(it, DiagramLink).GetPoints()
                            g.FillRectangle(Brushes.White, p.X - 3 * px, p.Y - 3 * px, 6 * px, 6 * px)
                            g.DrawRectangle(sel, p.X - 3 * px, p.Y - 3 * px, 6 * px, 6 * px)
                        Next
                    End If
                Next
                If (m_Mode = "link" OrElse m_Mode = "linkend") AndAlso m_Moved Then
                    ' The link being drawn or re-attached follows the mouse from its fixed end.
                    Dim fromPt As PointF = m_DownDoc
                    If m_Mode = "link" Then fromPt = CType(m_DragItem, DiagramNode).GetCenter()
                    If m_Mode = "linkend" Then
                        Dim pts = CType(m_DragItem, DiagramLink).GetPoints()
                        fromPt = If(m_LinkEnd = 0, pts(pts.Length - 1), pts(0))
                    End If
                    g.DrawLine(sel, fromPt, m_LastDoc)
                ElseIf Not m_Rubber.IsEmpty Then
                    g.DrawRectangle(sel, m_Rubber.X, m_Rubber.Y, m_Rubber.Width, m_Rubber.Height)
                End If
            End Using
        End Sub

        Private Shared Function ToMfButton(b As MouseButtons) As MouseButton
            If b = MouseButtons.Right Then Return MouseButton.Right
            If b = MouseButtons.Middle Then Return MouseButton.Middle
            Return MouseButton.Left
        End Function

        Private ReadOnly Property CanModify As Boolean
            Get
                Return Behavior <> Behavior.TransformationLock AndAlso Behavior <> Behavior.Idle AndAlso Behavior <> Behavior.Pan
            End Get
        End Property

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If m_Diagram Is Nothing Then Return
            m_DownPt = e.Location
            m_DownDoc = ClientToDoc(e.Location)
            m_LastDoc = m_DownDoc
            m_DownButton = e.Button
            m_Moved = False
            m_Mode = ""
            m_DragItem = m_Diagram.GetItemAt(m_DownDoc, 3 / ZoomScale)
            If e.Button = MouseButtons.Right OrElse e.Button = MouseButtons.Middle OrElse Behavior = Behavior.Pan OrElse (ModifierKeys And Keys.Alt) <> 0 Then
                m_Mode = "pan"
                Return
            End If
            If e.Button <> MouseButtons.Left Then Return
            Dim hit As DiagramItem = m_DragItem
            ' A selected link's end handle takes the mouse before what lies under it (its node, the node's caption).
            Dim handleTol As Single = 5 / ZoomScale
            Dim handleLink As DiagramLink = m_Diagram.Selection.Items.OfType(Of DiagramLink).FirstOrDefault(
                Function(l) (l.AllowMoveStart AndAlso Distance(l.GetPoints().First(), m_DownDoc) <= handleTol) OrElse (l.AllowMoveEnd AndAlso Distance(l.GetPoints().Last(), m_DownDoc) <= handleTol))
            If handleLink IsNot Nothing Then hit = handleLink
            ' A click on a locked item acts on the item it is attached to.
            Dim target As DiagramItem = hit
            If target IsNot Nothing AndAlso target.Locked Then target = target.MasterGroup?.MainItem
            ' Fold button of a container caption.
            Dim cont As ContainerNode = TryCast(hit, ContainerNode)
            If cont IsNot Nothing AndAlso cont.Foldable AndAlso cont.FoldGlyph().Contains(m_DownDoc) Then
                cont.Folded = Not cont.Folded
                m_Diagram.Raise(If(cont.Folded, "ContainerFolded", "ContainerUnfolded"), New NodeEventArgs(cont, m_DownDoc))
                Return
            End If
            Select Case Behavior
                Case Behavior.DrawShapes, Behavior.DrawContainers
                    If hit Is Nothing Then m_Mode = "create" : Return
                Case Behavior.DrawLinks, Behavior.LinkShapes
                    If TypeOf target Is DiagramNode AndAlso CType(target, DiagramNode).AllowOutgoingLinks Then m_Mode = "link" : m_DragItem = target : Return
                    If hit Is Nothing AndAlso Behavior = Behavior.LinkShapes Then m_Mode = "create" : Return
            End Select
            If target Is Nothing Then
                If (ModifierKeys And Keys.Control) = 0 Then m_Diagram.Selection.Clear()
                m_Mode = "rubber"
                Return
            End If
            If (ModifierKeys And Keys.Control) <> 0 Then
                If target.Selected Then m_Diagram.Selection.RemoveItem(target) Else m_Diagram.Selection.AddItem(target)
            ElseIf Not target.Selected Then
                m_Diagram.Selection.Clear()
                m_Diagram.ActiveItem = target
            End If
            If target.Selected Then m_Diagram.ActiveItem = target
            m_DragItem = target
            If Not CanModify OrElse Not target.Selected Then Return
            Dim link As DiagramLink = TryCast(target, DiagramLink)
            If link IsNot Nothing Then
                Dim pts = link.GetPoints(), tol As Single = 5 / ZoomScale
                If link.AllowMoveStart AndAlso Distance(pts(0), m_DownDoc) <= tol Then
                    m_Mode = "linkend" : m_LinkEnd = 0
                ElseIf link.AllowMoveEnd AndAlso Distance(pts(pts.Length - 1), m_DownDoc) <= tol Then
                    m_Mode = "linkend" : m_LinkEnd = 1
                End If
                Return
            End If
            Dim node As DiagramNode = CType(target, DiagramNode)
            Dim rb As RectangleF = node.GetRotatedBounds()
            If (node.EnabledHandles And AdjustmentHandles.ResizeBottomRight) <> 0 AndAlso Distance(New PointF(rb.Right, rb.Bottom), m_DownDoc) <= 5 / ZoomScale Then
                m_Mode = "resize"
            ElseIf (node.EnabledHandles And AdjustmentHandles.Move) <> 0 Then
                m_Mode = "move"
            End If
        End Sub

        Private Shared Function Distance(a As PointF, b As PointF) As Single
            Return CSng(Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2))
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If m_Diagram Is Nothing Then Return
            Dim doc As PointF = ClientToDoc(e.Location)
            If m_Mode = "" Then
                Dim it As DiagramItem = m_Diagram.GetItemAt(doc, 3 / ZoomScale)
                Dim tip As String = If(it IsNot Nothing AndAlso Not String.IsNullOrEmpty(it.ToolTip), it.ToolTip, m_Diagram.ToolTip)
                If m_Tip.GetToolTip(Me) <> tip Then m_Tip.SetToolTip(Me, tip)
                Return
            End If
            If Not m_Moved AndAlso Math.Abs(e.X - m_DownPt.X) <= 3 AndAlso Math.Abs(e.Y - m_DownPt.Y) <= 3 Then Return
            Dim first As Boolean = Not m_Moved
            m_Moved = True
            Select Case m_Mode
                Case "pan"
                    If m_DownButton <> MouseButtons.Right OrElse (RightButtonActions And MouseButtonActions.Pan) <> 0 Then
                        ScrollTo(m_ScrollX - (doc.X - m_LastDoc.X), m_ScrollY - (doc.Y - m_LastDoc.Y))
                        doc = ClientToDoc(e.Location)
                    End If
                Case "move"
                    If first AndAlso Not StartMove() Then m_Mode = "" : Return
                    m_Diagram.m_Dragging = True
                    Dim dx As Single = doc.X - m_LastDoc.X, dy As Single = doc.Y - m_LastDoc.Y
                    For Each n In m_MovedNodes
                        n.Move(n.Bounds.X + dx, n.Bounds.Y + dy)
                    Next
                Case "resize"
                    Dim n As DiagramNode = CType(m_DragItem, DiagramNode)
                    If first Then
                        Dim v As New NodeValidationEventArgs(n, doc)
                        m_Diagram.Raise("NodeStartModifying", v)
                        If v.Cancel Then m_Mode = "" : Return
                        m_MovedNodes = New List(Of DiagramNode) From {n}
                    End If
                    n.Resize(Math.Max(5, doc.X - n.Bounds.X), Math.Max(5, doc.Y - n.Bounds.Y))
                Case "linkend"
                    If first Then
                        Dim v As New LinkValidationEventArgs(CType(m_DragItem, DiagramLink), m_LinkEnd)
                        m_Diagram.Raise("LinkStartModifying", v)
                        If v.Cancel Then m_Mode = "" : Return
                    End If
                    Invalidate()
                Case "link"
                    Invalidate()
                Case "rubber", "create"
                    m_Rubber = RectangleF.FromLTRB(Math.Min(m_DownDoc.X, doc.X), Math.Min(m_DownDoc.Y, doc.Y), Math.Max(m_DownDoc.X, doc.X), Math.Max(m_DownDoc.Y, doc.Y))
                    Invalidate()
            End Select
            m_LastDoc = doc
        End Sub

        ''' <summary>Starts moving the grabbed node, or the whole selection when several nodes are selected.</summary>
        Private Function StartMove() As Boolean
            Dim node As DiagramNode = CType(m_DragItem, DiagramNode)
            If m_Diagram.Selection.Nodes.Count <= 1 Then
                Dim v As New NodeValidationEventArgs(node, m_DownDoc)
                m_Diagram.Raise("NodeStartModifying", v)
                If v.Cancel AndAlso m_Diagram.Selection.Nodes.Count <= 1 Then Return False
            End If
            m_MovedNodes = m_Diagram.Selection.Nodes.Where(Function(n) Not n.Locked AndAlso (n.EnabledHandles And AdjustmentHandles.Move) <> 0).ToList()
            ' Attached items and container children follow their masters, so they aren't moved twice.
            m_MovedNodes.RemoveAll(Function(n) IsFollower(n, m_MovedNodes))
            Return m_MovedNodes.Count > 0
        End Function

        Private Shared Function IsFollower(n As DiagramNode, moving As List(Of DiagramNode)) As Boolean
            Dim master As DiagramNode = TryCast(n.MasterGroup?.MainItem, DiagramNode)
            Dim c As DiagramNode = ContainerNode.GetContainer(n)
            Return (master IsNot Nothing AndAlso (moving.Contains(master) OrElse IsFollower(master, moving))) OrElse
                   (c IsNot Nothing AndAlso (moving.Contains(c) OrElse IsFollower(c, moving)))
        End Function

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If m_Diagram Is Nothing Then Return
            Dim doc As PointF = ClientToDoc(e.Location)
            Dim mode As String = m_Mode
            m_Mode = ""
            Dim rubber As RectangleF = m_Rubber
            m_Rubber = RectangleF.Empty
            Invalidate()
            If Not m_Moved Then
                ' A click: raise the clicked event of the item under the mouse.
                Dim it As DiagramItem = m_Diagram.GetItemAt(doc, 3 / ZoomScale)
                If mode = "pan" AndAlso e.Button <> MouseButtons.Right Then Return
                If TypeOf it Is DiagramNode Then
                    m_Diagram.Raise("NodeClicked", New NodeEventArgs(CType(it, DiagramNode), doc, ToMfButton(e.Button)))
                ElseIf TypeOf it Is DiagramLink Then
                    m_Diagram.Raise("LinkClicked", New LinkEventArgs(CType(it, DiagramLink), doc, ToMfButton(e.Button)))
                End If
                Return
            End If
            Select Case mode
                Case "move", "resize"
                    FinishMove()
                Case "linkend"
                    Dim link As DiagramLink = CType(m_DragItem, DiagramLink)
                    Dim target As DiagramNode = NodeAt(doc, Nothing)
                    ' An end dropped away from any node snaps back.
                    If target Is Nothing Then Return
                    If m_LinkEnd = 0 AndAlso target.AllowOutgoingLinks Then link.Origin = target
                    If m_LinkEnd = 1 AndAlso target.AllowIncomingLinks Then link.Destination = target
                    m_Diagram.Raise("LinkModified", New LinkEventArgs(link, doc, MouseButton.Left, m_LinkEnd))
                Case "rubber"
                    For Each n In m_Diagram.Nodes.ToList()
                        If n.IsShown() AndAlso Not n.Locked AndAlso rubber.Contains(n.GetRotatedBounds()) Then m_Diagram.Selection.AddItem(n)
                    Next
                Case "create"
                    If rubber.Width < 1 OrElse rubber.Height < 1 Then Return
                    Dim n As DiagramNode
                    If Behavior = Behavior.DrawContainers Then
                        n = New ContainerNode(m_Diagram) With {.Bounds = rubber}
                    Else
                        n = New ShapeNode(m_Diagram) With {.Bounds = rubber}
                    End If
                    m_Diagram.Nodes.Add(n)
                    If m_Diagram.SelectAfterCreate Then
                        m_Diagram.Selection.Clear()
                        m_Diagram.ActiveItem = n
                    End If
                    m_Diagram.Raise("NodeCreated", New NodeEventArgs(n, doc))
                Case "link"
                    Dim origin As DiagramNode = CType(m_DragItem, DiagramNode)
                    Dim target As DiagramNode = NodeAt(doc, origin)
                    If target IsNot Nothing AndAlso target.AllowIncomingLinks Then
                        Dim link As DiagramLink = m_Diagram.Factory.CreateDiagramLink(origin, target)
                        m_Diagram.Raise("LinkCreated", New LinkEventArgs(link, doc))
                    End If
            End Select
        End Sub

        ''' <summary>The topmost unlocked shown node at the point (its master when the hit is attached).</summary>
        Private Function NodeAt(doc As PointF, exclude As DiagramNode) As DiagramNode
            For Each it In m_Diagram.Items.AsEnumerable().Reverse()
                Dim n As DiagramNode = TryCast(it, DiagramNode)
                If n IsNot Nothing AndAlso n IsNot exclude AndAlso n.IsShown() AndAlso n.HitTest(doc, 0) Then
                    If n.Locked Then n = TryCast(n.MasterGroup?.MainItem, DiagramNode)
                    If n IsNot Nothing AndAlso n IsNot exclude AndAlso Not TypeOf n Is ContainerNode Then Return n
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Snaps moved nodes to the grid, updates containment, then raises the modified events.</summary>
        Private Sub FinishMove()
            If m_MovedNodes Is Nothing Then Return
            Dim moved = m_MovedNodes
            m_MovedNodes = Nothing
            m_Diagram.m_Dragging = False
            For Each n In moved
                If m_Diagram.AlignToGrid AndAlso m_Diagram.GridSizeX > 0 AndAlso m_Diagram.GridSizeY > 0 Then
                    n.Move(CSng(Math.Round(n.Bounds.X / m_Diagram.GridSizeX)) * m_Diagram.GridSizeX, CSng(Math.Round(n.Bounds.Y / m_Diagram.GridSizeY)) * m_Diagram.GridSizeY)
                End If
                UpdateContainment(n)
                ContainerNode.GetContainer(n)?.ChildMoved(n)
                m_Diagram.ResizeToFitItem(n)
            Next
            If moved.Count > 1 Then m_Diagram.Raise("SelectionModified", New SelectionEventArgs(moved.Cast(Of DiagramItem).ToList()))
            For Each n In moved
                m_Diagram.Raise("NodeModified", New NodeEventArgs(n, m_LastDoc))
            Next
        End Sub

        Private Sub UpdateContainment(n As DiagramNode)
            If n.MasterGroup IsNot Nothing Then Return
            Dim c As PointF = n.GetCenter()
            Dim target As ContainerNode = m_Diagram.Items.OfType(Of ContainerNode).LastOrDefault(
                Function(x) Not IsWithin(x, n) AndAlso x.IsShown() AndAlso Not x.Folded AndAlso x.ContainsPoint(c) AndAlso x.OnDropOver(n))
            Dim current As ContainerNode = ContainerNode.GetContainer(n)
            If target Is current Then Return
            If current IsNot Nothing Then
                If Not current.AllowRemoveChildren Then Return
                current.Remove(n)
            End If
            If target IsNot Nothing Then target.Add(n)
        End Sub

        ''' <summary>True when the node is n itself or lies (at any depth) inside n.</summary>
        Private Shared Function IsWithin(node As DiagramNode, n As DiagramNode) As Boolean
            While node IsNot Nothing
                If node Is n Then Return True
                node = ContainerNode.GetContainer(node)
            End While
            Return False
        End Function

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If m_Diagram Is Nothing Then Return
            Dim doc As PointF = ClientToDoc(e.Location)
            Dim it As DiagramItem = m_Diagram.GetItemAt(doc, 3 / ZoomScale)
            If TypeOf it Is DiagramNode Then
                m_Diagram.Raise("NodeDoubleClicked", New NodeEventArgs(CType(it, DiagramNode), doc, ToMfButton(e.Button)))
            ElseIf TypeOf it Is DiagramLink Then
                m_Diagram.Raise("LinkDoubleClicked", New LinkEventArgs(CType(it, DiagramLink), doc, ToMfButton(e.Button)))
            Else
                m_Diagram.Raise("DoubleClicked", New DiagramEventArgs(doc, ToMfButton(e.Button)))
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            Dim stepDoc As Single = 40 / ZoomScale * Math.Sign(e.Delta)
            If (ModifierKeys And Keys.Shift) <> 0 Then
                ScrollTo(m_ScrollX - stepDoc, m_ScrollY)
            Else
                ScrollTo(m_ScrollX, m_ScrollY - stepDoc)
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If m_Diagram Is Nothing OrElse e.KeyCode <> Keys.Delete OrElse DelKeyAction = DelKeyAction.None OrElse Not CanModify Then Return
            Dim items As List(Of DiagramItem) = If(DelKeyAction = DelKeyAction.DeleteActiveItem,
                New List(Of DiagramItem) From {m_Diagram.ActiveItem}, m_Diagram.Selection.Items)
            For Each it In items.Where(Function(i) i IsNot Nothing AndAlso Not i.Locked)
                Dim link As DiagramLink = TryCast(it, DiagramLink)
                If link IsNot Nothing Then
                    Dim v As New LinkValidationEventArgs(link)
                    m_Diagram.Raise("LinkDeleting", v)
                    If Not v.Cancel AndAlso link.Parent IsNot Nothing Then m_Diagram.Links.Remove(link)
                ElseIf it.Parent IsNot Nothing Then
                    ' Nodes are removed here without any NodeDeleting event, unlike MindFusion's
                    ' view, which raises it first so handlers can cancel the deletion, as this
                    ' code does for links with LinkDeleting.
                    m_Diagram.Nodes.Remove(CType(it, DiagramNode))
                End If
            Next
        End Sub
    End Class

    ''' <summary>A diagram view showing one page of a document at a time, with optional page tabs.</summary>
    Public Class TabbedDiagramView
        Inherits DiagramView

        Private m_Document As DiagramDocument
        Private ReadOnly m_Tabs As New TabStrip()

        Private Class TabStrip
            Inherits ToolStrip
            Public Sub New()
                MyBase.New(New ToolStripItem() {})
                GripStyle = ToolStripGripStyle.Hidden
                Dock = DockStyle.Bottom
            End Sub
        End Class

        Public Sub New()
            Controls.Add(m_Tabs)
            m_Tabs.Visible = False
        End Sub

        Public Property TabAlignment As TabAlignment
            Get
                Return If(m_Tabs.Dock = DockStyle.Top, TabAlignment.Top, TabAlignment.Bottom)
            End Get
            Set(value As TabAlignment)
                m_Tabs.Dock = If(value = TabAlignment.Top, DockStyle.Top, DockStyle.Bottom)
            End Set
        End Property
        ''' <summary>
        ''' These tab options are only stored here. No new-page tab, close or navigation buttons are
        ''' drawn, tab titles cannot be edited, and tab width is not limited, unlike MindFusion's
        ''' TabbedDiagramView, which shows those features when they are set.
        ''' </summary>
        Public Property ShowCreateNewTab As Boolean
        Public Property ShowTabCloseButtons As Boolean
        Public Property ShowTabNavigationButtons As Boolean
        Public Property AllowRenamePages As Boolean
        Public Property MaxTabSize As Integer = 200

        Public Property ShowTabs As Boolean
            Get
                Return m_Tabs.Visible
            End Get
            Set(value As Boolean)
                m_Tabs.Visible = value
            End Set
        End Property

        Public Property Document As DiagramDocument
            Get
                Return m_Document
            End Get
            Set(value As DiagramDocument)
                If m_Document IsNot Nothing Then RemoveHandler m_Document.Pages.Changed, AddressOf PagesChanged
                m_Document = value
                If value IsNot Nothing Then AddHandler value.Pages.Changed, AddressOf PagesChanged
                CurrentPage = If(value IsNot Nothing AndAlso value.Pages.Count > 0, value.Pages(0), Nothing)
                PagesChanged(Nothing, EventArgs.Empty)
            End Set
        End Property

        Public Property CurrentPage As DiagramPage
            Get
                Return TryCast(Diagram, DiagramPage)
            End Get
            Set(value As DiagramPage)
                Diagram = value
                For Each b As ToolStripButton In m_Tabs.Items
                    b.Checked = b.Tag Is value
                Next
            End Set
        End Property

        Private Sub PagesChanged(sender As Object, e As EventArgs)
            m_Tabs.Items.Clear()
            If m_Document Is Nothing Then Return
            If CurrentPage IsNot Nothing AndAlso Not m_Document.Pages.Contains(CurrentPage) Then CurrentPage = Nothing
            ' A tabbed view always shows a page while its document has one.
            If CurrentPage Is Nothing AndAlso m_Document.Pages.Count > 0 Then CurrentPage = m_Document.Pages(0)
            For Each p In m_Document.Pages
                Dim page As DiagramPage = p
                Dim b As New ToolStripButton(page.Title) With {.Tag = page, .Checked = page Is CurrentPage, .AutoSize = True}
                AddHandler b.Click, Sub() CurrentPage = page
                m_Tabs.Items.Add(b)
            Next
        End Sub
    End Class

    ''' <summary>Scales along the edges of a diagram view; the view is hosted inside the ruler.</summary>
    Public Class Ruler
        Inherits Control

        Private m_View As DiagramView
        Private m_Hosted As Boolean
        Private Const ScaleSize As Integer = 18

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Unit As MeasureUnit = MeasureUnit.Millimeter
        ''' <summary>
        ''' EnableGuides is only stored here. No guide lines can be dragged out of these scales,
        ''' unlike MindFusion's Ruler.
        ''' </summary>
        Public Property EnableGuides As Boolean
        Public Property ShowIcon As Boolean
        Public Property TextColor As Color = SystemColors.ControlText

        Private m_HScale As Boolean = True
        Private m_VScale As Boolean = True
        Public Property HorizontalScaleVisible As Boolean
            Get
                Return m_HScale
            End Get
            Set(value As Boolean)
                m_HScale = value
                UpdatePadding()
            End Set
        End Property
        Public Property VerticalScaleVisible As Boolean
            Get
                Return m_VScale
            End Get
            Set(value As Boolean)
                m_VScale = value
                UpdatePadding()
            End Set
        End Property

        Private Sub UpdatePadding()
            Padding = New Padding(If(m_VScale, ScaleSize, 0), If(m_HScale, ScaleSize, 0), 0, 0)
            PerformLayout()
            Invalidate()
        End Sub

        ''' <summary>The hosted view fills the area inside the scales.</summary>
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim r As Rectangle = ClientRectangle
                Return New Rectangle(r.X + Padding.Left, r.Y + Padding.Top, Math.Max(0, r.Width - Padding.Left), Math.Max(0, r.Height - Padding.Top))
            End Get
        End Property

        ''' <summary>Setting a view moves it inside the ruler; clearing it puts the view back where it was.</summary>
        Public Property DiagramView As DiagramView
            Get
                Return m_View
            End Get
            Set(value As DiagramView)
                If value Is m_View Then Return
                If m_View IsNot Nothing Then
                    RemoveHandler m_View.ViewportChanged, AddressOf ViewChanged
                    If m_Hosted AndAlso Parent IsNot Nothing Then
                        Controls.Remove(m_View)
                        Parent.Controls.Add(m_View)
                        m_View.BringToFront()
                    End If
                    m_Hosted = False
                End If
                m_View = value
                If value IsNot Nothing Then
                    AddHandler value.ViewportChanged, AddressOf ViewChanged
                    If value.Parent Is Parent AndAlso Parent IsNot Nothing Then
                        Parent.Controls.Remove(value)
                        Controls.Add(value)
                        value.Dock = DockStyle.Fill
                        m_Hosted = True
                    End If
                    BringToFront()
                End If
                UpdatePadding()
            End Set
        End Property

        Private Sub ViewChanged(sender As Object, e As EventArgs)
            Invalidate(New Rectangle(0, 0, Width, Padding.Top))
            Invalidate(New Rectangle(0, 0, Padding.Left, Height))
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If m_View Is Nothing OrElse m_View.Diagram Is Nothing Then Return
            Dim unitPx As Single = UnitPixels() * m_View.ZoomFactor / 100
            If unitPx <= 0 Then Return
            ' A labelled tick every step units, step chosen so labels are at least 50 pixels apart.
            Dim stepUnits As Double = 1
            While stepUnits * unitPx < 50
                stepUnits *= If(CStr(stepUnits).StartsWith("2"), 2.5, 2)
            End While
            Dim origin As Point = m_View.DocToClient(PointF.Empty)
            Using p As New Pen(TextColor), b As New SolidBrush(TextColor)
                If m_HScale Then
                    e.Graphics.FillRectangle(SystemBrushes.Control, Padding.Left, 0, Width, Padding.Top)
                    Dim first As Double = Math.Floor(-origin.X / unitPx / stepUnits) * stepUnits
                    For u As Double = first To first + Width / unitPx + stepUnits Step stepUnits
                        Dim x As Integer = Padding.Left + origin.X + CInt(u * unitPx)
                        e.Graphics.DrawLine(p, x, Padding.Top - 6, x, Padding.Top)
                        e.Graphics.DrawString(u.ToString("0.#"), Font, b, x + 2, 0)
                    Next
                End If
                If m_VScale Then
                    e.Graphics.FillRectangle(SystemBrushes.Control, 0, Padding.Top, Padding.Left, Height)
                    Dim first As Double = Math.Floor(-origin.Y / unitPx / stepUnits) * stepUnits
                    For u As Double = first To first + Height / unitPx + stepUnits Step stepUnits
                        Dim y As Integer = Padding.Top + origin.Y + CInt(u * unitPx)
                        e.Graphics.DrawLine(p, Padding.Left - 6, y, Padding.Left, y)
                        e.Graphics.DrawString(u.ToString("0.#"), Font, b, 0, y + 2)
                    Next
                End If
            End Using
        End Sub

        ''' <summary>Client pixels per ruler unit at 100% zoom.</summary>
        Private Function UnitPixels() As Single
            Dim d As New Diagram() With {.MeasureUnit = Unit}
            Return d.PixelsPerUnit
        End Function
    End Class

    ''' <summary>The whole diagram in small with the shown part framed; click or drag to scroll there.</summary>
    Public Class Overview
        Inherits Control

        Private m_View As DiagramView

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.AppWorkspace
        End Sub

        Public Property FitAll As Boolean = True
        Public Property ScaleFactor As Single = 10

        Public Property DiagramView As DiagramView
            Get
                Return m_View
            End Get
            Set(value As DiagramView)
                If m_View IsNot Nothing Then
                    RemoveHandler m_View.Invalidated, AddressOf ViewInvalidated
                    RemoveHandler m_View.ViewportChanged, AddressOf ViewInvalidated
                End If
                m_View = value
                If value IsNot Nothing Then
                    AddHandler value.Invalidated, AddressOf ViewInvalidated
                    AddHandler value.ViewportChanged, AddressOf ViewInvalidated
                End If
                Invalidate()
            End Set
        End Property

        Private Sub ViewInvalidated(sender As Object, e As EventArgs)
            Invalidate()
        End Sub

        Private Function GetScale(d As Diagram) As Single
            If Not FitAll Then Return ScaleFactor / 100 * d.PixelsPerUnit
            Dim b As RectangleF = d.Bounds
            If b.Width <= 0 OrElse b.Height <= 0 Then Return 1
            Return Math.Min((Width - 4) / b.Width, (Height - 4) / b.Height)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim d As Diagram = m_View?.Diagram
            If d Is Nothing Then Return
            Dim s As Single = GetScale(d)
            Dim g As Graphics = e.Graphics
            g.TranslateTransform(2, 2)
            g.ScaleTransform(s, s)
            g.TranslateTransform(-d.Bounds.X, -d.Bounds.Y)
            d.Draw(g, d.Bounds)
            Dim v As RectangleF = m_View.Viewport
            Using p As New Pen(Color.Red, 2 / s)
                g.DrawRectangle(p, v.X, v.Y, v.Width, v.Height)
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            ScrollViewTo(e.Location)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If e.Button = MouseButtons.Left Then ScrollViewTo(e.Location)
        End Sub

        Private Sub ScrollViewTo(pt As Point)
            Dim d As Diagram = m_View?.Diagram
            If d Is Nothing Then Return
            Dim s As Single = GetScale(d)
            Dim v As RectangleF = m_View.Viewport
            m_View.ScrollTo(d.Bounds.X + (pt.X - 2) / s - v.Width / 2, d.Bounds.Y + (pt.Y - 2) / s - v.Height / 2)
        End Sub
    End Class

End Namespace

Namespace MindFusion.Common.WinForms

    Public Enum TickPosition
        Left = 0
        Right
        Both
        None
    End Enum

    ''' <summary>A vertical slider setting the zoom of its target: top is the most zoomed in.</summary>
    Public Class ZoomControl
        Inherits Control

        Private m_Target As MindFusion.Common.IZoomTarget

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Property MinZoomFactor As Single = 10
        Public Property MaxZoomFactor As Single = 400
        Public Property TickPosition As TickPosition

        Public Property Target As MindFusion.Common.IZoomTarget
            Get
                Return m_Target
            End Get
            Set(value As MindFusion.Common.IZoomTarget)
                If m_Target IsNot Nothing Then RemoveHandler m_Target.ZoomChanged, AddressOf TargetZoomChanged
                m_Target = value
                If value IsNot Nothing Then AddHandler value.ZoomChanged, AddressOf TargetZoomChanged
                Invalidate()
            End Set
        End Property

        Private Sub TargetZoomChanged(sender As Object, e As EventArgs)
            Invalidate()
        End Sub

        Private ReadOnly Property Track As Rectangle
            Get
                Dim r As Rectangle = ClientRectangle
                r = New Rectangle(r.X + Padding.Left, r.Y + Padding.Top + 20, r.Width - Padding.Horizontal, r.Height - Padding.Vertical - 40)
                Return r
            End Get
        End Property

        ' Zoom is spread logarithmically along the track.
        Private Function ZoomToY(z As Single) As Integer
            Dim t As Rectangle = Track
            Dim f As Double = (Math.Log(z) - Math.Log(MinZoomFactor)) / (Math.Log(MaxZoomFactor) - Math.Log(MinZoomFactor))
            Return t.Bottom - CInt(Math.Max(0, Math.Min(1, f)) * t.Height)
        End Function

        Private Function YToZoom(y As Integer) As Single
            Dim t As Rectangle = Track
            Dim f As Double = Math.Max(0, Math.Min(1, (t.Bottom - y) / Math.Max(1, t.Height)))
            Return CSng(Math.Exp(Math.Log(MinZoomFactor) + f * (Math.Log(MaxZoomFactor) - Math.Log(MinZoomFactor))))
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim t As Rectangle = Track
            If t.Height <= 0 Then Return
            Dim cx As Integer = t.X + t.Width \ 2
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using p As New Pen(ForeColor), b As New SolidBrush(ForeColor)
                g.DrawLine(p, cx, t.Top, cx, t.Bottom)
                If TickPosition <> TickPosition.None Then
                    For Each z As Single In {10, 25, 50, 100, 200, 400}
                        If z < MinZoomFactor OrElse z > MaxZoomFactor Then Continue For
                        Dim y As Integer = ZoomToY(z)
                        If TickPosition <> TickPosition.Right Then g.DrawLine(p, cx - 8, y, cx - 3, y)
                        If TickPosition <> TickPosition.Left Then g.DrawLine(p, cx + 3, y, cx + 8, y)
                    Next
                End If
                g.DrawString("+", Font, b, cx - 5, t.Top - 18)
                g.DrawString("-", Font, b, cx - 4, t.Bottom + 2)
                If m_Target IsNot Nothing Then
                    Dim y As Integer = ZoomToY(m_Target.ZoomFactor)
                    g.FillEllipse(SystemBrushes.Highlight, cx - 6, y - 6, 12, 12)
                    g.DrawString(CInt(m_Target.ZoomFactor) & "%", Font, b, cx + 8, y - 7)
                End If
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If m_Target Is Nothing Then Return
            Dim t As Rectangle = Track
            If e.Y < t.Top Then
                m_Target.ZoomFactor = Math.Min(MaxZoomFactor, m_Target.ZoomFactor * 1.25F)
            ElseIf e.Y > t.Bottom Then
                m_Target.ZoomFactor = Math.Max(MinZoomFactor, m_Target.ZoomFactor / 1.25F)
            Else
                m_Target.ZoomFactor = YToZoom(e.Y)
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If m_Target IsNot Nothing AndAlso e.Button = MouseButtons.Left AndAlso Track.Contains(Track.X, e.Y) Then m_Target.ZoomFactor = YToZoom(e.Y)
        End Sub
    End Class

End Namespace
