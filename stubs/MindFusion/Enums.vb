' Stand-in for MindFusion Diagramming (WinForms): the enumerations and event arguments the program uses.
Imports System.Drawing

Namespace MindFusion.Diagramming

    Public Enum Behavior
        Modify = 0
        DrawShapes
        DrawLinks
        LinkShapes
        DrawContainers
        TransformationLock
        Idle
        Pan
    End Enum

    Public Enum DelKeyAction
        None = 0
        DeleteSelectedItems
        DeleteActiveItem
    End Enum

    <Flags>
    Public Enum MouseButtonActions
        None = 0
        Pan = 1
        Cancel = 2
        [Select] = 4
    End Enum

    Public Enum MouseButton
        Left = 0
        Right
        Middle
    End Enum

    Public Enum AutoResize
        None = 0
        RightAndDown
        AllDirections
    End Enum

    Public Enum ShadowsStyle
        None = 0
        OneLevel
        ZOrder
    End Enum

    Public Enum RestrictToBounds
        NoRestriction = 0
        Intersection
        InsideOnly
    End Enum

    Public Enum LinkCrossings
        Straight = 0
        Arcs
        Cut
    End Enum

    Public Enum MeasureUnit
        Millimeter = 0
        Inch
        Point
        Pixel
        Centimeter
    End Enum

    Public Enum GridStyle
        Points = 0
        Lines
    End Enum

    Public Enum HandlesStyle
        SquareHandles = 0
        DashFrame
        HatchFrame
        HatchHandles
        HatchHandles2
        HatchHandles3
        MoveOnly
        SquareHandles2
        Invisible
    End Enum

    <Flags>
    Public Enum AdjustmentHandles
        None = 0
        ResizeTopLeft = 1
        ResizeTopRight = 2
        ResizeBottomRight = 4
        ResizeBottomLeft = 8
        ResizeTopCenter = 16
        ResizeMiddleRight = 32
        ResizeBottomCenter = 64
        ResizeMiddleLeft = 128
        Move = 256
        Rotate = 512
        All = 1023
    End Enum

    Public Enum GroupRotation
        None = 0
        RotateWithMaster
    End Enum

    Public Enum FitSize
        AutoSize = 0
        KeepRatio
        KeepWidth
        KeepHeight
    End Enum

    Public Enum LinkShape
        Bezier = 0
        Polyline
        Cascading
    End Enum

    Public Enum SimpleShape
        Rectangle = 0
        RoundedRectangle
    End Enum

    Public Class DiagramEventArgs
        Inherits EventArgs
        Public ReadOnly Property MousePosition As PointF
        Public ReadOnly Property MouseButton As MouseButton
        Public Sub New(mousePosition As PointF, button As MouseButton)
            Me.MousePosition = mousePosition
            Me.MouseButton = button
        End Sub
    End Class

    Public Class NodeEventArgs
        Inherits EventArgs
        Public ReadOnly Property Node As DiagramNode
        Public ReadOnly Property MousePosition As PointF
        Public ReadOnly Property MouseButton As MouseButton
        Public Sub New(node As DiagramNode, Optional mousePosition As PointF = Nothing, Optional button As MouseButton = MouseButton.Left)
            Me.Node = node
            Me.MousePosition = mousePosition
            Me.MouseButton = button
        End Sub
    End Class

    Public Class NodeValidationEventArgs
        Inherits NodeEventArgs
        Public Property Cancel As Boolean
        Public Sub New(node As DiagramNode, mousePosition As PointF)
            MyBase.New(node, mousePosition)
        End Sub
    End Class

    Public Class LinkEventArgs
        Inherits EventArgs
        Public ReadOnly Property Link As DiagramLink
        Public ReadOnly Property MousePosition As PointF
        Public ReadOnly Property MouseButton As MouseButton
        ''' <summary>0 for the link's start point, 1 for its end point, -1 when no end was dragged.</summary>
        Public ReadOnly Property AdjustmentHandle As Integer
        Public Sub New(link As DiagramLink, Optional mousePosition As PointF = Nothing, Optional button As MouseButton = MouseButton.Left, Optional adjustmentHandle As Integer = -1)
            Me.Link = link
            Me.MousePosition = mousePosition
            Me.MouseButton = button
            Me.AdjustmentHandle = adjustmentHandle
        End Sub
    End Class

    Public Class LinkValidationEventArgs
        Inherits LinkEventArgs
        Public Property Cancel As Boolean
        Public Sub New(link As DiagramLink, Optional adjustmentHandle As Integer = -1)
            MyBase.New(link, Nothing, MouseButton.Left, adjustmentHandle)
        End Sub
    End Class

    Public Class SelectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Items As List(Of DiagramItem)
        Public Sub New(items As List(Of DiagramItem))
            Me.Items = items
        End Sub
    End Class

    Public Class ContainerChildEventArgs
        Inherits EventArgs
        Public ReadOnly Property Container As ContainerNode
        Public ReadOnly Property Node As DiagramNode
        Public Sub New(container As ContainerNode, node As DiagramNode)
            Me.Container = container
            Me.Node = node
        End Sub
    End Class

End Namespace
