' Shows an entity as a diagram node and keeps two companion nodes stacked over it: a caption node
' carrying the label, and a screen node that is painted only while the pictogram is highlighted.
' Both companions are attached to this node's subordinate group, so they follow it when it moves.
' RefreshPropertiesFromEntity pulls location, then shape, size and rotation, then colours, then
' caption text, font and placement from the entity's pictogram properties. Each step compares
' against the value last applied and touches the diagram only on a change. Initialize must run
' once before any refresh, because it creates the group and both companion nodes.
Option Strict On

Imports MindFusion.Diagramming

Imports DiagramUtil = FUTURE.DiagramUtilities

Friend MustInherit Class PrimaryEntityBasePictogram
    Inherits ShapeNode
    Implements IEntityGUI

    ''' <summary>
    ''' Set by Initialize and cleared by Delete; EntityRepresented throws while it is Nothing.
    ''' </summary>
    Private m_EntityRepresented As IEntityWithGUI
    Protected m_IsHighlighted As Boolean = False
    ''' <summary>
    ''' Caption, details, placement and the three colour fields hold the values last applied, so
    ''' updates can skip unchanged values.
    ''' </summary>
    Private m_caption As String
    Private m_DetailsText As String
    Private m_CaptionNode As ShapeNode
    Private m_highlightScreenNode As ShapeNode
    Private m_CaptionPlacement As DiagramUtil.TextPositions
    Private m_fillColor As Drawing.Color
    Private m_borderColor As Drawing.Color
    Private m_textColor As Drawing.Color
    ''' <summary>
    ''' Alpha applied to every dynamic colour, kept within 0 to 255; at 255 colours pass through
    ''' unchanged.
    ''' </summary>
    Private m_alphaValue As Integer = 255
    ''' <summary>
    ''' NaN means not yet computed; LineThicknessMultiplier fills it lazily and IsHighlighted resets
    ''' it.
    ''' </summary>
    Private m_lineThicknessMultiplier As Single = Single.NaN
    ''' <summary>
    ''' Each decoration's colour as first seen, keyed by the decoration object, so alpha is always
    ''' applied to the original colour.
    ''' </summary>
    Private m_decorationBrushColors As New Dictionary(Of ShapeDecoration, Drawing.Color)
    Private m_decorationPenColors As New Dictionary(Of ShapeDecoration, Drawing.Color)

    ''' <summary>
    ''' Gives only the node's default geometry and look; the entity, group and companion nodes come
    ''' from Initialize.
    ''' </summary>
    Public Sub New()
        Me.InitializeMainShape(New Point(0, 0))
    End Sub

    Public Sub New(entityToRepresent As IEntityWithGUI, ParentDiagramPage As DiagramPage)
        Me.New()
        Me.Initialize(entityToRepresent, ParentDiagramPage)
    End Sub

    Private Sub InitializeMainShape(newLocation As PointF)

        Dim NewBounds As New RectangleF
        NewBounds.Location = newLocation
        ' Width is DefaultSize and height is that width times DefaultShapeAspectRatio.
        NewBounds.Size = New SizeF(DiagramUtil.DefaultSize, DiagramUtil.DefaultShapeAspectRatio * DiagramUtil.DefaultSize)
        Me.LayerIndex = 1
        Me.Bounds = NewBounds
        Me.Shape = DiagramUtil.DefaultShape
        Me.m_fillColor = DiagramUtil.DefaultFillColor
        Me.Brush = DiagramUtil.DefaultBackBrush
        Me.EnabledHandles = AdjustmentHandles.Move
        Me.HandlesStyle = CType(7, HandlesStyle)
        Me.Expandable = False
    End Sub

    ''' <summary>
    ''' Order matters: Nodes.Add gives this node its Parent, and CreateGroup gives it the
    ''' SubordinateGroup, and the two Create calls below need both.
    ''' </summary>
    Public Overloads Sub Initialize(entityToRepresent As IEntityWithGUI, parentDiagram As DiagramPage) Implements IEntityGUI.Initialize
        Me.m_EntityRepresented = entityToRepresent
        Me.Tag = Me.m_EntityRepresented
        parentDiagram.Nodes.Add(Me)

        parentDiagram.Factory.CreateGroup(Me)

        With Me.SubordinateGroup
            ' With AutoDeleteItems set, the attached caption and highlight nodes are handled
            ' together with this master node.
            .AutoDeleteItems = True
            .FollowMasterContainment = True
            .FollowMasterRotation = CType(0, GroupRotation)
            .Expandable = True
        End With

        ' The caption comes first so the highlight screen is created and given ZTop afterwards.
        CreateCaptionShapeNode()
        CreateHighlightScreenNode()
    End Sub

    Private Sub CreateCaptionShapeNode()

        Me.m_CaptionNode = New ShapeNode
        Me.Parent.Nodes.Add(Me.m_CaptionNode)

        ' Inside is the placement for the first attachment; the default placement is applied just
        ' after the caption is attached.
        Me.m_CaptionPlacement = DiagramUtil.TextPositions.Inside

        With Me.m_CaptionNode
            .Tag = "Caption"    'indicates that this node is a label, and is not otherwise important for the base entity representations
            .Bounds = Me.Bounds
            .Brush = DiagramUtil.transparentBrush
            .Pen = DiagramUtil.transparentPen
            .TextFormat = DiagramUtil.CenteredStringFormat
            .Font = DiagramUtil.DefaultTextFont
            ' Matching the cached text colour to the default brush lets a later update keep the
            ' shared default brush when the colour stays the same.
            Me.m_textColor = DiagramUtil.DefaultTextColor
            .TextBrush = DiagramUtil.DefaultTextBrush
            .RotateText = False
            .Locked = True
            .LayerIndex = 1
            .ZTop(True)
        End With

        Me.SubordinateGroup.AttachToSideMiddle(Me.m_CaptionNode, 0)
        Me.m_CaptionPlacement = DiagramUtil.DefaultTextPosition

        Me.UpdateCaptionSizeAndPlacement()

    End Sub

    ''' <summary>
    ''' Covers the main node with the same bounds and stays fully transparent until
    ''' UpdateHighlighted paints it.
    ''' </summary>
    Private Sub CreateHighlightScreenNode()

        Me.m_highlightScreenNode = New ShapeNode
        Me.Parent.Nodes.Add(Me.m_highlightScreenNode)

        With Me.m_highlightScreenNode
            .Tag = "Caption"    'indicates that this node is a label, and is not otherwise important for the base entity representations
            .Brush = DiagramUtil.transparentBrush
            .Pen = DiagramUtil.transparentPen
            .Bounds = Me.Bounds
            .Locked = True
            .LayerIndex = 1
            .ZTop(True)
        End With

        Me.SubordinateGroup.AttachToSideMiddle(Me.m_highlightScreenNode, 0)

    End Sub

    ''' <summary>
    ''' Throws instead of returning Nothing, so any member that reads it before Initialize or after
    ''' Delete fails here.
    ''' </summary>
    Public ReadOnly Property EntityRepresented As IEntityWithGUI Implements IEntityGUI.EntityRepresented
        Get
            If Me.m_EntityRepresented Is Nothing Then Throw New FUTUREException("Pictogram has no associated Entity.")
            Return Me.m_EntityRepresented
        End Get
    End Property

    Public ReadOnly Property PrimaryEntityRepresented As IEntityWithPrimaryDiagram
        Get
            ' TryCast yields Nothing when the entity lacks a primary diagram, and callers then
            ' dereference PictogramProps on it.
            Return TryCast(Me.EntityRepresented, IEntityWithPrimaryDiagram)
        End Get
    End Property

    Public Property IsHighlighted() As Boolean
        Get
            Return Me.m_IsHighlighted
        End Get
        Set(ByVal value As Boolean)
            ' Setting the same value does nothing. On a change the screen is repainted, the
            ' multiplier is reset and recomputed, and subclasses redraw their lines.
            If Me.m_IsHighlighted <> value Then
                Me.m_IsHighlighted = value
                Me.UpdateHighlighted()
                Me.m_lineThicknessMultiplier = Single.NaN
                Me.UpdateLineThicknesses()
            End If
        End Set
    End Property

    Public Property TransparencyAlphaValue As Integer
        Get
            Return Me.m_alphaValue
        End Get
        Set(value As Integer)
            ' Out-of-range values are clamped, so 300 becomes 255 and -5 becomes 0; updates run
            ' only when the stored value changes.
            If value < 0 Then value = 0
            If value > 255 Then value = 255
            If Me.m_alphaValue <> value Then
                Me.m_alphaValue = value
                Me.UpdatesAfterTransparencyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Colours and caption text brush both pass through GetDynamicColor, so both are rebuilt with
    ''' the new alpha.
    ''' </summary>
    Protected Overridable Sub UpdatesAfterTransparencyChanged()
        Me.UpdateFillAndLineColor()
        Me.UpdatePictogramLabelEtc()
    End Sub

    Public ReadOnly Property LineThicknessMultiplier() As Single
        Get
            ' Highlighted gives 3 and plain gives 1; the result is cached until IsHighlighted
            ' changes again.
            If Single.IsNaN(Me.m_lineThicknessMultiplier) Then
                If Me.IsHighlighted Then
                    Me.m_lineThicknessMultiplier = 3
                Else
                    Me.m_lineThicknessMultiplier = 1
                End If
            End If
            Return Me.m_lineThicknessMultiplier
        End Get
    End Property

    Public ReadOnly Property DetailsTextForGUI As String Implements IEntityGUI.DetailsTextForGUI
        Get
            Return Me.m_DetailsText
        End Get
    End Property

    Protected Overridable Sub UpdateHighlighted()
        If Me.m_IsHighlighted Then
            Me.m_highlightScreenNode.Brush = DiagramUtil.highlightedCaptionBackBrush
            Me.m_highlightScreenNode.Pen = DiagramUtil.DefaultPen
        Else
            Me.m_highlightScreenNode.Brush = DiagramUtil.transparentBrush
            Me.m_highlightScreenNode.Pen = DiagramUtil.transparentPen
        End If
    End Sub

    ''' <summary>
    ''' Runs location, style, then labels; with no pictogram properties nothing is updated. Any
    ''' failure is rethrown wrapped with the entity name, and the cause is kept as the inner
    ''' exception.
    ''' </summary>
    Public Overridable Sub RefreshPropertiesFromEntity() Implements IEntityGUI.RefreshPropertiesFromEntity
        Try

            If Me.PrimaryEntityRepresented.PictogramProps Is Nothing Then Exit Sub
            Me.UpdateLocation()
            Me.UpdatePictogramStyle()
            Me.UpdatePictogramLabelEtc()

        Catch ex As Exception
            Throw New ApplicationException("Errors encountered while updating diagram for entity '" & Me.EntityRepresented.Name & "'", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves only when the entity's left and top differ from the current bounds. The page is grown
    ''' to fit the node only if auto-resize is enabled.
    ''' </summary>
    Private Sub UpdateLocation()
        Dim NewLocation As New PointF(Me.EntityRepresented.LeftCoordinate, Me.EntityRepresented.TopCoordinate)
        If Me.Bounds.Location <> NewLocation Then
            Me.Move(NewLocation.X, NewLocation.Y)
            If Me.Parent.AutoResize <> AutoResize.None Then Me.Parent.ResizeToFitItem(Me)
        End If
    End Sub

    ''' <summary>
    ''' At full alpha the base colour is returned with its own alpha. Otherwise its alpha is
    ''' replaced, not multiplied: a base with alpha 200 at value 128 becomes 128.
    ''' </summary>
    Protected Function GetDynamicColor(baseColor As Drawing.Color) As Drawing.Color
        If Me.TransparencyAlphaValue = 255 Then
            Return baseColor
        Else
            Return Drawing.Color.FromArgb(Me.TransparencyAlphaValue, baseColor)
        End If
    End Function

    Protected Overridable Function GetDynamicFillColor() As Drawing.Color
        Return Me.GetDynamicColor(Me.PrimaryEntityRepresented.PictogramProps.GetEffectiveFillColor())
    End Function

    Protected Overridable Function GetDynamicBorderColor() As Drawing.Color
        Return Me.GetDynamicColor(DiagramUtil.DefaultPenColor)
    End Function

    Protected Overridable Function GetDynamicTextColor() As Drawing.Color
        Return Me.GetDynamicColor(Me.PrimaryEntityRepresented.PictogramProps.GetEffectiveTextColor())
    End Function

    Protected Sub UpdatePictogramStyle()
        Dim props As PictogramModel = Me.PrimaryEntityRepresented.PictogramProps

        Dim sizeChanged As Boolean = False
        Dim newShape As Shape = props.GetEffectiveShape()
        ' Shapes are compared by Id. A change resets the height from the current width before the
        ' size check below runs.
        If Me.Shape.Id <> newShape.Id Then
            Me.Shape = newShape
            If Me.Shape.Id.StartsWith("ftr", StringComparison.OrdinalIgnoreCase) Then
                'future shapes never have different XY aspect ratios
                Me.Resize(Me.Bounds.Width, Me.Bounds.Width)
            Else
                'to support when this is being updated before the locations are read from the database..
                Me.Resize(Me.Bounds.Width, Me.Bounds.Width * DiagramUtil.DefaultShapeAspectRatio)
            End If
            sizeChanged = True
        End If

        ' The effective size is compared with the width. For bounds 40 by 30 and size 60, the
        ' width becomes 60 and the height 45, keeping the old 0.75 ratio; differences of 0.1 or
        ' less are ignored.
        Dim newHeight As Double = props.GetEffectiveSize
        If Math.Abs(Me.Bounds.Width - newHeight) > 0.1 Then
            Dim oldBounds As RectangleF = Me.Bounds
            Dim oldVsWidthRatio As Double = oldBounds.Height / oldBounds.Width
            Me.Resize(CSng(newHeight), CSng(oldVsWidthRatio * newHeight))
            sizeChanged = True
        End If

        If Me.RotationAngle <> props.RotationAngle Then
            Me.RotationAngle = props.RotationAngle
            sizeChanged = True
        End If

        ' Any geometry change is copied to the highlight screen, re-places the caption and gives
        ' subclasses a chance to move their own attachments.
        If sizeChanged Then
            With Me.m_highlightScreenNode
                .Shape = Me.Shape
                .Bounds = Me.Bounds
                .RotationAngle = Me.RotationAngle
            End With
            Me.UpdateCaptionSizeAndPlacement()
            Me.UpdateOtherAttachedItems()
        End If

        ' Colours are refreshed on every call, whether or not the geometry changed.
        Me.UpdateFillAndLineColor()

        props = Nothing
    End Sub

    ''' <summary>
    ''' Empty hook; subclasses override it to re-place their own attached items after geometry
    ''' changes.
    ''' </summary>
    Protected Overridable Sub UpdateOtherAttachedItems()
    End Sub

    Private Sub UpdateFillAndLineColor()
        Dim newFillColor As Drawing.Color = Me.GetDynamicFillColor()

        ' The default and transparent colours reuse the shared brushes; any other colour gets a
        ' new brush. Nothing is replaced while the colour is unchanged.
        If Not Me.m_fillColor.Equals(newFillColor) Then
            Me.m_fillColor = newFillColor
            If (newFillColor = DiagramUtil.DefaultFillColor) Then
                Me.Brush = DiagramUtil.DefaultBackBrush
            ElseIf (newFillColor = Drawing.Color.Transparent) Then
                Me.Brush = DiagramUtil.transparentBrush
            Else
                Me.Brush = New MindFusion.Drawing.SolidBrush(newFillColor)
            End If
        End If


        ' The border field starts as the Color default value, so the first call sets the pen
        ' unless the computed colour equals that default.
        Dim newbordercolor As Drawing.Color = Me.GetDynamicBorderColor

        If Not Me.m_borderColor.Equals(newbordercolor) Then
            Me.m_borderColor = newbordercolor

            If (newbordercolor = DiagramUtil.DefaultPenColor) Then
                Me.Pen = DiagramUtil.DefaultPen
            ElseIf (newbordercolor = Drawing.Color.Transparent) Then
                Me.Pen = DiagramUtil.transparentPen
            Else
                Me.Pen = New MindFusion.Drawing.Pen(newbordercolor)
            End If
        End If

        ' Each decoration's brush and pen are replaced with transparency applied to the colour first
        ' seen for that decoration. A decoration without its own pen takes the node's pen colour.
        If Me.Shape.ShapeDecorations IsNot Nothing Then
            For Each sd As ShapeDecoration In Me.Shape.ShapeDecorations
                Dim sdBrush As MindFusion.Drawing.SolidBrush = TryCast(sd.Brush, MindFusion.Drawing.SolidBrush)
                If sdBrush IsNot Nothing Then
                    ' Each new brush is built from the stored colour, not from the brush already
                    ' faded, so lowering alpha and then raising it back to 255 restores the
                    ' original colour.
                    If Not Me.m_decorationBrushColors.ContainsKey(sd) Then Me.m_decorationBrushColors(sd) = sdBrush.Color
                    Dim sdNewBrush As New MindFusion.Drawing.SolidBrush(Me.GetDynamicColor(Me.m_decorationBrushColors(sd)))
                    sd.Brush = sdNewBrush
                End If

                Dim sdPenBaseColor As Drawing.Color
                If Not Me.m_decorationPenColors.TryGetValue(sd, sdPenBaseColor) Then
                    If sd.Pen Is Nothing Then
                        ' The node's pen is read after it was updated above, so this base already
                        ' carries the current alpha.
                        sdPenBaseColor = Me.Pen.Color
                    Else
                        sdPenBaseColor = sd.Pen.Color
                    End If
                    Me.m_decorationPenColors(sd) = sdPenBaseColor
                End If
                sd.Pen = New MindFusion.Drawing.Pen(Me.GetDynamicColor(sdPenBaseColor))
            Next
        End If


    End Sub


    ''' <summary>
    ''' Empty hook; subclasses redraw lines here using LineThicknessMultiplier, which has already
    ''' been reset when this runs from IsHighlighted.
    ''' </summary>
    Protected Overridable Sub UpdateLineThicknesses()
    End Sub

    Protected Function GetDefaultLineColor() As Drawing.Color
        Dim lineColor As Drawing.Color
        ' Gas and water injection networks get their own chart colours; every other map type uses
        ' the production line colour.
        Dim mapType As DiagramUtil.DiagramMapTypes = Me.EntityRepresented.parentEntity.DiagramMapType
        Select Case mapType
            Case DiagramUtil.DiagramMapTypes.GasInjectionNetwork
                lineColor = FUTUREApplication.ChartColorForInjectionGas
            Case DiagramUtil.DiagramMapTypes.WaterInjectionNetwork
                lineColor = FUTUREApplication.ChartColorForInjectionWater
            Case Else
                lineColor = DiagramUtil.DefaultProductionLineColor
        End Select
        Return lineColor
    End Function

    Protected Overridable Function GetTextForCaptionLabel() As String
        Return Me.EntityRepresented.Name
    End Function

    Protected Sub UpdatePictogramLabelEtc()

        Dim legoM1 As IEntityWithGUI = Me.EntityRepresented

        ' A new caption re-runs placement because the caption is resized to fit its text for the
        ' outside placements.
        Dim newCaption As String = Me.GetTextForCaptionLabel()
        If Me.m_caption <> newCaption Then
            Me.m_caption = newCaption
            Me.m_CaptionNode.Text = Me.m_caption
            Me.UpdateCaptionSizeAndPlacement()
        End If

        ' The tooltip is copied to all three nodes, so hovering the caption or the highlight
        ' screen shows the same text.
        Dim newTooltip As String = legoM1.ToolTipForGUI
        If Me.ToolTip <> newTooltip Then
            Me.ToolTip = newTooltip
            Me.m_CaptionNode.ToolTip = newTooltip
            Me.m_highlightScreenNode.ToolTip = newTooltip
        End If

        Dim newTextForDetailsCaption As String = legoM1.DetailsTextForGUI
        If Me.m_DetailsText <> newTextForDetailsCaption Then
            Me.m_DetailsText = newTextForDetailsCaption
        End If

        Dim props As PictogramModel = Me.PrimaryEntityRepresented.PictogramProps

        ' The font from the properties is disposed at the end of the Using block, so the caption
        ' gets a copy. The font it replaces is disposed only after the swap.
        Using newFont As Drawing.Font = props.GetEffectiveTextFont()
            If Not newFont.Equals(Me.m_CaptionNode.Font) Then
                Dim oldFont As Drawing.Font = Me.m_CaptionNode.Font
                Me.m_CaptionNode.Font = New Drawing.Font(newFont, newFont.Style)
                If oldFont IsNot Nothing Then oldFont.Dispose()
            End If
        End Using

        Dim newTextColor As Drawing.Color = Me.GetDynamicTextColor
        ' Works like the fill colour: the default colour keeps the shared brush, and any other
        ' colour gets a new one.
        If Me.m_textColor <> newTextColor Then
            Me.m_textColor = newTextColor
            If newTextColor = DiagramUtil.DefaultTextColor Then
                Me.m_CaptionNode.TextBrush = DiagramUtil.DefaultTextBrush
            Else
                Me.m_CaptionNode.TextBrush = New MindFusion.Drawing.SolidBrush(newTextColor)
            End If
        End If

        Dim newCaptionPlacement As DiagramUtil.TextPositions = props.GetEffectiveTextPosition()
        If Me.m_CaptionPlacement <> newCaptionPlacement Then
            Me.m_CaptionPlacement = newCaptionPlacement
            Me.UpdateCaptionSizeAndPlacement()
        End If

        props = Nothing
    End Sub

    ''' <summary>
    ''' The caption is first given the node's rotated bounds, which is the final size for Inside.
    ''' For the other placements it is refitted to its text and set 15 units outside that side. For
    ''' example, with bounds at Y 50 and height 30, Bottom puts it at Y 95, and Top at Y 35 minus
    ''' the caption height.
    ''' </summary>
    Private Sub UpdateCaptionSizeAndPlacement()
        Dim CaptionNewLocation As New PointF()
        Dim CaptionOffset As Single = 15
        Dim attachNo As Integer
        Dim myRotatedBounds As RectangleF = Me.GetRotatedBounds()
        Me.m_CaptionNode.Resize(myRotatedBounds.Width, myRotatedBounds.Height)

        Select Case Me.m_CaptionPlacement
            Case DiagramUtil.TextPositions.Inside
                CaptionNewLocation.X = myRotatedBounds.X
                CaptionNewLocation.Y = myRotatedBounds.Y
                attachNo = 0
            Case DiagramUtil.TextPositions.Bottom
                Me.m_CaptionNode.ResizeToFitText(CType(2, FitSize))
                CaptionNewLocation.X = myRotatedBounds.X
                CaptionNewLocation.Y = myRotatedBounds.Bottom + CaptionOffset
                attachNo = 2
            Case DiagramUtil.TextPositions.Top
                Me.m_CaptionNode.ResizeToFitText(CType(2, FitSize))
                CaptionNewLocation.X = myRotatedBounds.X
                CaptionNewLocation.Y = myRotatedBounds.Top - CaptionOffset - Me.m_CaptionNode.Bounds.Height
                attachNo = 0
            Case DiagramUtil.TextPositions.Right
                Me.m_CaptionNode.ResizeToFitText(CType(2, FitSize))
                CaptionNewLocation.X = myRotatedBounds.Right + CaptionOffset
                CaptionNewLocation.Y = myRotatedBounds.Y
                attachNo = 1
            Case DiagramUtil.TextPositions.Left
                Me.m_CaptionNode.ResizeToFitText(CType(2, FitSize))
                CaptionNewLocation.X = myRotatedBounds.Left - CaptionOffset - Me.m_CaptionNode.Bounds.Width
                CaptionNewLocation.Y = myRotatedBounds.Y
                attachNo = 3
        End Select
        Me.m_CaptionNode.Move(CaptionNewLocation.X, CaptionNewLocation.Y)

        ' Detaching first drops the old attachment, so the caption is re-anchored at the side
        ' chosen for the current placement.
        Me.SubordinateGroup.Detach(Me.m_CaptionNode)
        Me.SubordinateGroup.AttachToSideMiddle(Me.m_CaptionNode, attachNo)

    End Sub

    ''' <summary>
    ''' Always allows deletion; subclasses override it to refuse and explain why through
    ''' returnMessage.
    ''' </summary>
    Public Overridable Function AllowDelete(ByRef returnMessage As String) As Boolean Implements IEntityGUI.AllowDelete
        Return True
    End Function

    Public Overridable Sub Delete() Implements IEntityGUI.Delete
        ' The selection is cleared before removal, and the entity is dropped last, so
        ' EntityRepresented throws from then on.
        Me.Parent.Selection.Clear()
        Me.Parent.Nodes.Remove(Me)
        Me.m_EntityRepresented = Nothing
    End Sub


End Class
