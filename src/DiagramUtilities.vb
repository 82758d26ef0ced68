Imports System.Runtime.CompilerServices

''' <summary>
''' Defaults, shapes and helpers shared by the network and reservoir maps. The brushes and pens are
''' shared instances; pictograms compare against them to avoid building new ones on each refresh.
''' </summary>
Public Module DiagramUtilities

    Public Enum TextPositions
        Unassigned = 0
        Inside
        Top
        Bottom
        Left
        Right
    End Enum

    Public Enum DiagramMapTypes
        Unknown = 0
        ProductionNetwork
        GasInjectionNetwork
        WaterInjectionNetwork
        Reservoirs
        PipeNetwork
        Towers
        WaterSystem
    End Enum

    Public ReadOnly MAP_DEFAULTBACKCOLOR As Color = Color.White

    Public Const DefaultSize As Single = 40
    Public Const DefaultShapeAspectRatio As Single = 0.6F
    Public Const DefaultParentLineWeight As Single = 1
    Public Const DefaultStepParentLineWeight As Single = 1
    Public Const DefaultProdInjLineWeight As Single = 2
    Public Const DefaultTextPosition As TextPositions = TextPositions.Bottom

    Public ReadOnly DefaultFillColor As Color = Color.FromArgb(198, 217, 241)
    Public ReadOnly DefaultPenColor As Color = Color.Black
    Public ReadOnly DefaultTextColor As Color = Color.Black
    Public ReadOnly DefaultProductionLineColor As Color = Color.Black

    Public ReadOnly DefaultBackBrush As New MindFusion.Drawing.SolidBrush(DefaultFillColor)
    Public ReadOnly DefaultLabelBackBrush As New MindFusion.Drawing.SolidBrush(Color.FromArgb(255, 255, 225))
    Public ReadOnly DefaultTextBrush As New MindFusion.Drawing.SolidBrush(DefaultTextColor)
    Public ReadOnly DefaultPen As New MindFusion.Drawing.Pen(DefaultPenColor)
    Public ReadOnly transparentBrush As New MindFusion.Drawing.SolidBrush(Color.Transparent)
    Public ReadOnly transparentPen As New MindFusion.Drawing.Pen(Color.Transparent)
    Public ReadOnly highlightedCaptionBackBrush As New MindFusion.Drawing.SolidBrush(Color.FromArgb(80, Color.Yellow))

    ''' <summary>A new format each call: labels change their own format's alignment and dispose it.</summary>
    Public ReadOnly Property CenteredStringFormat As StringFormat
        Get
            Return New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        End Get
    End Property

    ''' <summary>Default look of the groups users draw on a map.</summary>
    Public ReadOnly FutureContainerStyle As New MindFusion.Diagramming.Style() With {
        .Brush = New MindFusion.Drawing.SolidBrush(Color.FromArgb(204, Color.LightGray)),
        .Pen = New MindFusion.Drawing.Pen(Color.DimGray),
        .TextBrush = New MindFusion.Drawing.SolidBrush(Color.Black)}

    ''' <summary>Default look of the labels users draw on a map.</summary>
    Public ReadOnly FutureLabelStyle As New MindFusion.Diagramming.Style() With {
        .Brush = DefaultLabelBackBrush,
        .Pen = New MindFusion.Drawing.Pen(Color.Gray),
        .TextBrush = DefaultTextBrush}

    ''' <summary>A new font each call, so callers may dispose what they get.</summary>
    Public ReadOnly Property DefaultTextFont As Font
        Get
            Return New Font(FormTools.OSFont.Name, 8, FontStyle.Regular)
        End Get
    End Property

    Public ReadOnly Property DefaultShape As MindFusion.Diagramming.Shape
        Get
            Return MindFusion.Diagramming.Shapes.RoundRect
        End Get
    End Property

    ''' <summary>Names of the known (non-system) colours, for colour pickers.</summary>
    Public ReadOnly Property ColorNamesList As List(Of String)
        Get
            Return [Enum].GetValues(GetType(KnownColor)).Cast(Of KnownColor)().
                Where(Function(k) Not Color.FromKnownColor(k).IsSystemColor).
                Select(Function(k) k.ToString()).ToList()
        End Get
    End Property

    ''' <summary>
    ''' A colour from a name ("Red"), an HTML value ("#FF0000") or an ARGB integer ("-65536"); text
    ''' that is none of these gives defaultColor (Color.Empty unless given).
    ''' </summary>
    Public Function TryGetColor(colorText As String, Optional defaultColor As Color = Nothing) As Color
        If String.IsNullOrWhiteSpace(colorText) Then Return defaultColor
        colorText = colorText.Trim()
        Dim argb As Integer
        If Integer.TryParse(colorText, argb) Then Return Color.FromArgb(argb)
        Try
            Dim c As Color = ColorTranslator.FromHtml(colorText)
            If c.IsEmpty OrElse (c.A = 0 AndAlso c.R = 0 AndAlso c.G = 0 AndAlso c.B = 0 AndAlso Not c.IsKnownColor) Then Return defaultColor
            Return c
        Catch
            Return defaultColor
        End Try
    End Function

    Public Function IsShapeIDValid(shapeID As String) As Boolean
        Return MindFusion.Diagramming.Shape.FromId(shapeID) IsNot Nothing
    End Function

    ''' <summary>Registers the FUTURE map shapes (ids starting "ftr"); later calls do nothing.</summary>
    Public Sub CreateFutureShapes()
        If MindFusion.Diagramming.Shape.FromId("ftrWell") IsNot Nothing Then Return
        Dim square = Pts(0, 0, 100, 0, 100, 100, 0, 100)
        Dim dark As New MindFusion.Drawing.SolidBrush(Color.DimGray)
        Dim circle As MindFusion.Diagramming.Shape = MindFusion.Diagramming.Shapes.Ellipse
        ' A well: a circle with a dot in its centre.
        Dim well As New MindFusion.Diagramming.Shape(Pts(50, 0, 85, 15, 100, 50, 85, 85, 50, 100, 15, 85, 0, 50, 15, 15),
            {New MindFusion.Diagramming.ShapeDecoration(circle, New RectangleF(35, 35, 30, 30), dark, Nothing)}, "ftrWell")
        ' A manifold: a square with a bar across its middle.
        Dim manifold As New MindFusion.Diagramming.Shape(square,
            {New MindFusion.Diagramming.ShapeDecoration(MindFusion.Diagramming.Shapes.Rectangle, New RectangleF(0, 40, 100, 20), dark, Nothing)}, "ftrManifold")
        ' A separator: a square holding a circle.
        Dim separator As New MindFusion.Diagramming.Shape(square,
            {New MindFusion.Diagramming.ShapeDecoration(circle, New RectangleF(15, 15, 70, 70), Nothing, Nothing)}, "ftrSeparator")
        ' A platform: a deck on legs.
        Dim platform As New MindFusion.Diagramming.Shape(Pts(0, 0, 100, 0, 100, 40, 85, 40, 85, 100, 70, 100, 70, 40, 30, 40, 30, 100, 15, 100, 15, 40, 0, 40), "ftrPlatform")
        ' A compressor: a triangle over its base.
        Dim compressor As New MindFusion.Diagramming.Shape(Pts(0, 0, 100, 25, 100, 75, 0, 100), "ftrCompressor")
    End Sub

    Private Function Pts(ParamArray xy As Single()) As PointF()
        Dim result(xy.Length \ 2 - 1) As PointF
        For i As Integer = 0 To result.Length - 1
            result(i) = New PointF(xy(2 * i), xy(2 * i + 1))
        Next
        Return result
    End Function

    ''' <summary>Takes the link off its diagram (and so off its nodes).</summary>
    Public Sub RemoveLink(linkToRemove As MindFusion.Diagramming.DiagramLink)
        If linkToRemove?.Parent IsNot Nothing Then linkToRemove.Parent.Links.Remove(linkToRemove)
    End Sub

    ''' <summary>
    ''' A line from a node to another (or, for now, to nowhere) on the node's diagram, drawn below
    ''' the nodes. Only its end can be dragged, onto a new target node.
    ''' </summary>
    Public Function CreateNewLinkFromNode(originNode As MindFusion.Diagramming.DiagramNode, destinationNode As MindFusion.Diagramming.DiagramNode) As MindFusion.Diagramming.DiagramLink
        Dim map As MindFusion.Diagramming.Diagram = originNode.Parent
        Dim newLink As New MindFusion.Diagramming.DiagramLink(map, originNode, destinationNode)
        With newLink
            If destinationNode Is Nothing Then
                .StartPoint = originNode.GetCenter()
                .EndPoint = originNode.GetCenter()
            End If
            .Pen = New MindFusion.Drawing.Pen(DefaultProductionLineColor, DefaultParentLineWeight)
            .Shape = map.LinkShape
            .SegmentCount = 1
            .AllowMoveStart = False
            .AllowMoveEnd = True
        End With
        map.Links.Add(newLink)
        newLink.ZBottom(True)
        Return newLink
    End Function

    ''' <summary>A fixed marker link from a node to an anchor node, for a production-injection connector.</summary>
    Public Function CreateNewProdInjLink(originNode As MindFusion.Diagramming.DiagramNode, anchorNode As MindFusion.Diagramming.DiagramNode) As MindFusion.Diagramming.DiagramLink
        Dim newLink As MindFusion.Diagramming.DiagramLink = CreateNewLinkFromNode(originNode, anchorNode)
        With newLink
            .AllowMoveEnd = False
            .Locked = True
            .HeadShape = Nothing
            .Pen = New MindFusion.Drawing.Pen(DefaultProductionLineColor, DefaultProdInjLineWeight)
        End With
        Return newLink
    End Function

    ''' <summary>Puts the node in the group (container) that its entity belongs to, or takes it out of any.</summary>
    <Extension>
    Friend Sub UpdateParentContainerFromEntity(nodeOnMap As MindFusion.Diagramming.DiagramNode, entityContainer As MapContainerLabel)
        Dim currentContainer As MindFusion.Diagramming.ContainerNode = MindFusion.Diagramming.ContainerNode.GetContainer(nodeOnMap)
        Dim newContainer As MindFusion.Diagramming.ContainerNode = Nothing
        If entityContainer IsNot Nothing AndAlso nodeOnMap.Parent IsNot Nothing Then
            newContainer = TryCast(nodeOnMap.Parent.FindNode(entityContainer), MindFusion.Diagramming.ContainerNode)
        End If
        If newContainer Is currentContainer Then Return
        If currentContainer IsNot Nothing Then currentContainer.Remove(nodeOnMap)
        If newContainer IsNot Nothing Then newContainer.Add(nodeOnMap)
    End Sub

    ''' <summary>True when the node sits directly in the given group; nested groups hold their own children.</summary>
    Friend Function IsWithinContainedItems(parentContainer As MapContainerPictogram, nodeOnMap As MindFusion.Diagramming.DiagramNode) As Boolean
        Return nodeOnMap IsNot parentContainer AndAlso MindFusion.Diagramming.ContainerNode.GetContainer(nodeOnMap) Is parentContainer
    End Function

End Module
