' Represents group boxes on an entity map. MapContainerLabel is the stored model entity holding
' the caption, colours, fold state and the folded and unfolded sizes, and MapContainerPictogram is
' the MindFusion ContainerNode that draws it. The pictogram pulls its state from the label through
' RefreshPropertiesFromEntity. Edits made in the diagram come back through UpdateFoldedFromGUI and
' updateBoundsFromGUI, which store the new size under the current fold state. Folding the
' pictogram switches its size between the label's two stored sizes.
Imports MindFusion.Diagramming

Public Class MapContainerLabel
    Inherits MapLabel

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(parentMap As IEntityWithMapGUI, ByVal Name As String, Optional newBounds As RectangleF? = Nothing)
        MyBase.New(parentMap, Name, newBounds)
    End Sub

    ''' <summary>
    ''' Sets the look of a new group: a centred caption over light grey fill at alpha 204 of 255,
    ''' unfolded. The folded size is as wide as the bounds but only one caption line tall; for
    ''' example, bounds of 200 by 120 with a font 15 high give a folded size of 200 by 15.
    ''' </summary>
    Protected Overrides Sub Initialize(newBounds As RectangleF)
        m_bounds = newBounds
        m_Font = New Font(FormTools.OSFont, FontStyle.Regular)
        m_stringFormat = DiagramUtilities.CenteredStringFormat
        m_ShapeID = "Rectangle"
        m_textColor = Color.Black
        m_baseFillColor = Color.LightGray
        m_fillTransparency = 204
        m_roundedCorners = False
        m_isFolded = False
        m_unFoldedSize = newBounds.Size
        m_FoldedSize = New SizeF(m_unFoldedSize.Width, Me.CaptionHeight)
    End Sub

    ''' <summary>
    ''' Adds the label to its parent's map model and raises the model's EntityAdded event. Without a
    ''' parent entity, nothing is added and no event is raised.
    ''' </summary>
    Public Overrides Sub AddMeToCollectionOfParentEntityWithMap()
        If parentEntity IsNot Nothing Then
            parentEntity.MapModel.MapContainerLabels.Add(Me)
            ParentModel.RaiseEntityAdded(New FutureEventArgs(Me))
        End If
    End Sub

    ''' <summary>
    ''' The reverse of the add: removes the label from the parent's container list and raises
    ''' EntityRemoved, again only when a parent entity exists.
    ''' </summary>
    Public Overrides Sub RemoveMeFromCollectionOfParentEntityWithMap()
        If parentEntity IsNot Nothing Then
            parentEntity.MapModel.MapContainerLabels.Remove(Me)
            ParentModel.RaiseEntityRemoved(New FutureEventArgs(Me))
        End If
    End Sub

#Region "Copying and deleting of entity"
    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
    End Sub

    Public Overrides Sub CopySettingsTo(AnotherEntityInRun As Entity)
        MyBase.CopySettingsTo(AnotherEntityInRun)
        ' The target must be a MapContainerLabel or DirectCast throws. Only the corner setting is
        ' copied here, on top of what the base class copies.
        DirectCast(AnotherEntityInRun, MapContainerLabel).UseRoundedCorners = Me.UseRoundedCorners
    End Sub
#End Region

#Region "Reading Writing"
    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "MapContainerLabel"
    End Function

    Friend Overrides Function DatabaseTableName() As String
        Return "GUIMapContainerLabels"
    End Function

    Friend Overrides ReadOnly Property HasScenarioProperties() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The shape name comes from UseRoundedCorners alone and assignments are ignored, so a stored
    ''' or copied shape name cannot override the corner setting.
    ''' </summary>
    Public Overrides Property ShapeID As String
        Get
            If UseRoundedCorners Then
                Return "RoundRect"
            Else
                Return "Rectangle"
            End If
        End Get
        Set(value As String)
            'Do nothing!
        End Set
    End Property

#End Region

    Private m_isFolded As Boolean
    Public Property IsFolded As Boolean
        Get
            Return m_isFolded
        End Get
        Set(value As Boolean)
            If m_isFolded <> value Then
                m_isFolded = value
                NotifyPropertyChanged(NameOf(IsFolded))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows the label's font height so the folded caption strip fits the text. With no font it
    ''' falls back to 17, the same value the pictogram starts with.
    ''' </summary>
    Public ReadOnly Property CaptionHeight As Single
        Get
            If m_Font IsNot Nothing Then
                Return m_Font.Height
            Else
                Return 17 'Seems to be default for MindFusion.ContainerNode
            End If
        End Get
    End Property

    Private m_roundedCorners As Boolean
    Public Property UseRoundedCorners As Boolean
        Get
            Return m_roundedCorners
        End Get
        Set(value As Boolean)
            If m_roundedCorners <> value Then
                m_roundedCorners = value
                NotifyPropertyChanged(NameOf(UseRoundedCorners))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Counts container ancestors recursively: a top-level group is 0, a group inside it is 1, and
    ''' so on.
    ''' </summary>
    Public ReadOnly Property NestLevel As Integer
        Get
            If ParentContainer Is Nothing Then
                Return 0
            Else
                Return ParentContainer.NestLevel + 1
            End If
        End Get
    End Property

    Private m_FoldedSize As SizeF
    Public ReadOnly Property FoldedSize As SizeF
        Get
            Return m_FoldedSize
        End Get
    End Property

    Private m_unFoldedSize As SizeF
    Public ReadOnly Property UnfoldedSize As SizeF
        Get
            Return m_unFoldedSize
        End Get
    End Property

    Protected Overrides Sub WriteDerivedClassSpecificProperties(SqlInsertStringToUse As SqlInsertion)
        With SqlInsertStringToUse
            ' NestLevel and CaptionHeight are computed at save time, and
            ' ReadDerivedClassSpecificProperties does not read them back.
            .ChangeValue("NestLevel", NestLevel)
            .ChangeValue("IsFolded", IsFolded)
            .ChangeValue("RoundedCorners", UseRoundedCorners)
            .ChangeValue("CaptionHeight", CaptionHeight)
            With SqlInsertStringToUse
                .ChangeValue("FoldedWidth", FoldedSize.Width)
                .ChangeValue("FoldedHeight", FoldedSize.Height)
                .ChangeValue("UnfoldedWidth", UnfoldedSize.Width)
                .ChangeValue("UnfoldedHeight", UnfoldedSize.Height)
            End With
        End With
    End Sub

    ''' <summary>
    ''' Declares the eight extra columns with no values. WriteDerivedClassSpecificProperties fills
    ''' them using the same names, so renaming a field in one method requires the same change in the
    ''' other.
    ''' </summary>
    Protected Overrides Sub AddDerivedClassSpecificPropertiesToSqlInsertion(SqlInsertStringToUse As SqlInsertion)
        With SqlInsertStringToUse
            .AddField("NestLevel", Nothing, FutureDataType.ftInteger)
            .AddField("IsFolded", Nothing, FutureDataType.ftBoolean)
            .AddField("RoundedCorners", Nothing, FutureDataType.ftBoolean)
            .AddField("CaptionHeight", Nothing, FutureDataType.ftdouble)
            .AddField("FoldedWidth", Nothing, FutureDataType.ftdouble)
            .AddField("FoldedHeight", Nothing, FutureDataType.ftdouble)
            .AddField("UnfoldedWidth", Nothing, FutureDataType.ftdouble)
            .AddField("UnfoldedHeight", Nothing, FutureDataType.ftdouble)
        End With
    End Sub

    Protected Overrides Sub ReadDerivedClassSpecificProperties(RS As FutureRecordSet)
        ' Each column has its own fallback when null: corners and folding default to off, and the
        ' folded size defaults to the current bounds width by the caption height. The unfolded
        ' size defaults to the current bounds. For example, a null folded size on a 200 by 120
        ' label with caption height 17 becomes 200 by 17.
        UseRoundedCorners = RemoveDBNullsFromBoolean(RS.Fields("RoundedCorners").Value, False)
        Dim Width As Single = RemoveDBNulls(RS.Fields("FoldedWidth").Value, Bounds.Width)
        Dim Height As Single = RemoveDBNulls(RS.Fields("FoldedHeight").Value, CaptionHeight)
        m_FoldedSize = New SizeF(Width, Height)
        Width = RemoveDBNulls(RS.Fields("UnfoldedWidth").Value, Bounds.Width)
        Height = RemoveDBNulls(RS.Fields("UnfoldedHeight").Value, Bounds.Height)
        m_unFoldedSize = New SizeF(Width, Height)
        ' IsFolded is set last through its property, so its change notification fires only after
        ' both sizes are in place.
        IsFolded = RemoveDBNullsFromBoolean(RS.Fields("IsFolded").Value, False)
    End Sub

    ''' <summary>
    ''' Sets the field directly, so no property change notification is raised, unlike the IsFolded
    ''' setter.
    ''' </summary>
    Public Sub UpdateFoldedFromGUI(newValue As Boolean)
        m_isFolded = newValue
    End Sub

    Public Overrides Sub updateBoundsFromGUI(newBounds As RectangleF, newAngleDegree As Single)
        MyBase.updateBoundsFromGUI(newBounds, newAngleDegree)
        ' The size is stored under the current fold state. Resizing a folded group therefore
        ' changes only its folded size, and the unfolded size is kept for when the group opens
        ' again.
        If IsFolded Then
            m_FoldedSize = newBounds.Size
        Else
            m_unFoldedSize = newBounds.Size
        End If
    End Sub

End Class

''' <summary>
''' Diagram node that draws a MapContainerLabel as a foldable container that other map nodes can be
''' grouped into.
''' </summary>
Friend Class MapContainerPictogram
    Inherits ContainerNode
    Implements IEntityGUI


    ''' <summary>
    ''' After the second constructor runs, both fields refer to the same label; the typed field
    ''' gives access to label-only members.
    ''' </summary>
    Private m_EntityRepresented As IEntityWithGUI
    Private m_MapContainerLabel As MapContainerLabel

    Private m_detailsText As String 'Text for the details node, used for output map, not for all maps!
    ''' <summary>
    ''' Last values copied from the label. Each refresh compares against them to decide whether a
    ''' new caption or fill brush is needed.
    ''' </summary>
    Private m_textColor As Color
    Private m_baseFillColor As Color
    Private m_transparency As Integer

    Public Sub New()
        MyBase.New()
        InitializeContainerNode(New PointF(0, 0))
    End Sub

    Public Sub New(entityToRepresent As MapContainerLabel, parentMap As EntityMapGUI)
        Me.New()
        Me.m_MapContainerLabel = entityToRepresent
        Initialize(entityToRepresent, parentMap.DisplayedMap)
        ' Only a group drawn by the user collects the ungrouped nodes beneath it.
        If entityToRepresent.DrawnByUser Then AddAllNodesInsideBounds() 'Should only be used when the user draws the container, otherwise linked nodes will also be added.
    End Sub

    'When drawing a container on the map using 'Group' button, add any nodes that are inside the container to it.
    Private Sub AddAllNodesInsideBounds()
        Dim thisNode As DiagramNode
        ' A node is added only if it is an IEntityGUI, is not this container, has its centre
        ' inside the container and belongs to no container yet. Nodes already in a group are
        ' therefore never moved into this one.
        For Each thisNode In Me.Parent.Nodes
            If TypeOf thisNode Is IEntityGUI Then 'Only group FUTURE nodes
                If thisNode IsNot Me Then 'don't try to group this node to itself!
                    If Me.ContainsPoint(thisNode.GetCenter) Then 'Is fully encompassed by container border
                        If ContainerNode.GetContainer(thisNode) Is Nothing Then
                            Me.Add(thisNode)
                        End If
                    End If
                End If
            End If
        Next thisNode
    End Sub

    Private Sub InitializeContainerNode(newLocation As PointF)
        Dim newBounds As New RectangleF
        newBounds.Location = newLocation
        newBounds.Size = New SizeF(DiagramUtilities.DefaultSize, CSng(0.5 * DiagramUtilities.DefaultSize))
        Me.LayerIndex = 1
        Me.Bounds = newBounds
        Me.Shape = SimpleShape.Rectangle
        Me.EnabledHandles = AdjustmentHandles.All And Not AdjustmentHandles.Rotate
        Me.HandlesStyle = HandlesStyle.HatchHandles2
        Me.Expandable = False
        Me.Font = New Drawing.Font(FormTools.OSFont.Name, 8, FontStyle.Bold)
        Me.CaptionFormat = DiagramUtilities.CenteredStringFormat
        Me.CaptionHeight = 17 'Seems to be default for MindFusion.ContainerNode
        Me.Foldable = True 'This takes "CaptionHeight" into account, so must be set after it.
        Me.Folded = False
        Me.AllowAddChildren = True
        Me.AllowRemoveChildren = True
        Me.AllowIncomingLinks = False
        Me.AllowOutgoingLinks = False
        ' The container grows to fit added children but does not shrink by itself when they leave.
        Me.AutoGrow = True
        Me.AutoShrink = False
    End Sub

    Public Sub Initialize(entityRepresented As IEntityWithGUI, parentDiagram As MindFusion.Diagramming.DiagramPage) Implements IEntityGUI.Initialize
        ' The refresh below reads through MapContainerLabelRepresented and Parent. It therefore
        ' needs the typed label set beforehand, as the second constructor does, and the node added
        ' to the diagram first.
        Me.m_EntityRepresented = entityRepresented
        Me.Tag = m_EntityRepresented 'Points back to the FUTURE entity represented
        parentDiagram.Nodes.Add(Me)
        RefreshPropertiesFromEntity()
    End Sub

    Public ReadOnly Property EntityRepresented As IEntityWithGUI Implements IEntityGUI.EntityRepresented
        Get
            If m_EntityRepresented IsNot Nothing Then
                Return m_EntityRepresented
            End If
            Throw New FUTUREException("Pictogram has no associated Entity.")
        End Get
    End Property

    Public ReadOnly Property MapContainerLabelRepresented As MapContainerLabel
        Get
            If m_MapContainerLabel IsNot Nothing Then
                Return m_MapContainerLabel
            Else
                Throw New FUTUREException("Map container group label has no associated data.")
            End If
        End Get
    End Property

    Public ReadOnly Property DetailsTextForGUI As String Implements IEntityGUI.DetailsTextForGUI
        Get
            Return m_detailsText
        End Get
    End Property

    Public Overridable Sub RefreshPropertiesFromEntity() Implements IEntityGUI.RefreshPropertiesFromEntity
        Try
            ' Text, shape and colour are applied before bounds and fold state, and the container
            ' assignment comes last. Any failure is rethrown wrapped with the entity's name.
            UpdateText()
            UpdateShapeAndColor()

            Me.UpdateBoundsFromEntity()

            Me.UpdateParentContainerFromEntity(EntityRepresented.ParentContainer)
        Catch ex As Exception
            Throw New FUTUREException($"Errors encountered while updating diagram for entity '{EntityRepresented.Name}'", ex)
        End Try
    End Sub

    Protected Sub UpdateText()
        Dim useEntity As MapContainerLabel = Me.MapContainerLabelRepresented
        If Me.Caption <> useEntity.DisplayText Then Me.Caption = useEntity.DisplayText
        ' A changed font also resets the caption height to the label's font height, so the caption
        ' strip fits the new text.
        If Not Me.Font.Equals(useEntity.textFont) Then
            Me.Font = useEntity.textFont
            Me.CaptionHeight = useEntity.CaptionHeight
        End If
        If Me.m_textColor <> useEntity.textColor Then
            Me.m_textColor = useEntity.textColor
            Me.CaptionBrush = New MindFusion.Drawing.SolidBrush(Me.m_textColor)
        End If
        If Not Me.CaptionFormat.Equals(useEntity.TextStringFormat) Then Me.CaptionFormat = useEntity.TextStringFormat
        If Me.ToolTip <> useEntity.ToolTipForGUI Then Me.ToolTip = useEntity.ToolTipForGUI
        If m_detailsText <> useEntity.DetailsTextForGUI Then m_detailsText = useEntity.DetailsTextForGUI
    End Sub

    Protected Sub UpdateShapeAndColor()
        Dim useEntity As MapContainerLabel = Me.MapContainerLabelRepresented
        ' Only the two rectangle shapes are swapped; a node set to any other shape keeps it.
        If useEntity.UseRoundedCorners Then
            If Me.Shape = SimpleShape.Rectangle Then Me.Shape = SimpleShape.RoundedRectangle
        Else
            If Me.Shape = SimpleShape.RoundedRectangle Then Me.Shape = SimpleShape.Rectangle
        End If

        Dim colorDefined As Boolean = False
        If Me.m_baseFillColor <> useEntity.BaseFillColor Then
            Me.m_baseFillColor = useEntity.BaseFillColor
            colorDefined = True
        End If
        If Me.m_transparency <> useEntity.fillAlphaTransparency Then
            Me.m_transparency = useEntity.fillAlphaTransparency
            colorDefined = True
        End If
        ' A brush is rebuilt only when the fill colour or alpha has changed; both combine into one
        ' ARGB colour. For example, alpha 204 over light grey gives a grey fill that is 80%
        ' opaque.
        If colorDefined Then
            Me.Brush = New MindFusion.Drawing.SolidBrush(Color.FromArgb(Me.m_transparency, Me.m_baseFillColor))
        End If
    End Sub

    Private Sub UpdateBoundsFromEntity()
        Dim useEntity As MapContainerLabel = Me.MapContainerLabelRepresented
        ' Bounds are applied before Folded. When the fold state changes, the Folded setter's
        ' resize to the stored size overrides the bounds just set.
        If Me.Bounds <> useEntity.Bounds Then
            Me.Bounds = useEntity.Bounds
        End If

        If Me.Folded <> useEntity.IsFolded Then
            Me.Folded = useEntity.IsFolded
        End If

        If Me.RotationAngle <> useEntity.RotationAngle Then
            Me.RotationAngle = useEntity.RotationAngle
        End If

        ' If the diagram auto-resizes, it is grown to take in this node's new bounds.
        If Parent.AutoResize <> MindFusion.Diagramming.AutoResize.None Then Parent.ResizeToFitItem(Me)
    End Sub

    Public Overridable Function AllowDelete(ByRef returnMessage As String) As Boolean Implements IEntityGUI.AllowDelete
        Return True
    End Function

    ''' <summary>
    ''' Clears the whole diagram selection, not just this node, before removing the node. Both links
    ''' are then dropped, so EntityRepresented and MapContainerLabelRepresented throw afterwards.
    ''' </summary>
    Public Overridable Sub Delete() Implements IEntityGUI.Delete
        Parent.Selection.Clear()
        Parent.Nodes.Remove(Me)
        m_EntityRepresented = Nothing
        m_MapContainerLabel = Nothing
    End Sub

    Public Overrides Function OnDropOver(item As MindFusion.Diagramming.DiagramItem) As Boolean
        'This stops containers from being nested, which led to errors for some reason.
        If item.GetType Is GetType(ContainerNode) OrElse item.GetType Is GetType(ShapeNode) Then
            'Do nothing
            Return False
        Else
            ' The check above compares exact types. Any other item, including subclasses of
            ' ContainerNode or ShapeNode, gets the base behaviour.
            Return MyBase.OnDropOver(item)
        End If
    End Function

    Public Overrides Function OnDragOver(item As MindFusion.Diagramming.DiagramItem) As Boolean
        'This stops containers from being nested, which led to errors for some reason.
        If item.GetType Is GetType(ContainerNode) OrElse item.GetType Is GetType(ShapeNode) Then
            'Do nothing
            Return False
        Else
            ' Same exact-type rule as OnDropOver, applied while an item is dragged over the
            ' container.
            Return MyBase.OnDragOver(item)
        End If
    End Function

    ''' <summary>
    ''' Overloads hides the base property, so setting Folded through a ContainerNode reference skips
    ''' this resize. Unfolding restores the unfolded size.
    ''' </summary>
    Public Overloads Property Folded As Boolean
        Get
            Return MyBase.Folded
        End Get
        Set(foldedValue As Boolean)
            ' The base fold runs first, then the node is resized to the label's stored size for
            ' the new state. For example, folding a 200 by 120 group whose folded size is 200 by
            ' 17 leaves a 200 by 17 caption strip.
            MyBase.Folded = foldedValue
            If foldedValue Then 'If folded, there is a smaller size that is saved as a property of the FUTURE map label
                Dim newSize As SizeF = Me.MapContainerLabelRepresented.FoldedSize
                MyBase.Resize(newSize.Width, newSize.Height)
            ElseIf m_MapContainerLabel IsNot Nothing Then
                Dim newSize As SizeF = Me.MapContainerLabelRepresented.UnfoldedSize
                MyBase.Resize(newSize.Width, newSize.Height)
            End If
        End Set
    End Property

End Class
