' Draws one MapLabel as a MindFusion ShapeNode on a diagram page. The parented constructor stores
' the label, then Initialize adds the node to the page and pulls the label's state through
' RefreshPropertiesFromEntity, which runs UpdateText, UpdateShapeAndColor and UpdateBounds in
' turn. Each update compares the node's current or cached value with the label's and assigns only
' on a difference; the text color, fill color and alpha are cached in fields so brushes are
' rebuilt only when one of them changes. Delete takes the node off its page and drops both
' references to the label.
Imports MindFusion.Diagramming

Friend Class MapLabelPictogram
    Inherits MindFusion.Diagramming.ShapeNode
    Implements IEntityGUI

    ''' <summary>
    ''' Set by Initialize, while m_MapLabel is set only by the parented constructor; built that way,
    ''' both refer to the same label.
    ''' </summary>
    Private m_EntityRepresented As IEntityWithGUI
    Private m_MapLabel As MapLabel
    Private m_detailsText As String
    ''' <summary>
    ''' Last values turned into brushes; they start empty or zero, so the first refresh normally
    ''' builds both brushes.
    ''' </summary>
    Private m_textColor As Color
    Private m_baseFillColor As Color
    Private m_transparency As Integer

    ''' <summary>
    ''' Constructor needed for DeSerialization and parameterless Primitive Type casting.
    ''' </summary>
    ''' <remarks>Do not remove!</remarks>
    Public Sub New()
        MyBase.New()
        ' Gives the node its default look before any label is attached; the parented constructor
        ' then overwrites these values from the label.
        InitializeShapeNode(New Point(0, 0))
    End Sub
    Friend Sub New(entityToRepresent As MapLabel, ByVal parentMap As EntityMapGUI)
        Me.New()
        Me.m_MapLabel = entityToRepresent
        ' m_MapLabel is stored first because Initialize refreshes through MapLabelRepresented,
        ' which throws while it is unset.
        Me.Initialize(entityToRepresent, parentMap.DisplayedMap)
    End Sub
    Private Sub InitializeShapeNode(ByVal newLocation As System.Drawing.PointF)
        Dim newBounds As New RectangleF
        newBounds.Location = newLocation
        ' The default height is half the default width.
        newBounds.Size = New System.Drawing.SizeF(CSng(DiagramUtilities.DefaultSize), CSng(0.5 * DiagramUtilities.DefaultSize))
        Me.LayerIndex = 1
        Me.Bounds = newBounds                         'set starting size/location
        Me.Shape = MindFusion.Diagramming.Shapes.Rectangle
        ' Every handle except rotation, so users cannot rotate the node by dragging; its angle is
        ' set from the label's RotationAngle during refresh.
        Me.EnabledHandles = MindFusion.Diagramming.AdjustmentHandles.All And Not MindFusion.Diagramming.AdjustmentHandles.Rotate
        Me.HandlesStyle = MindFusion.Diagramming.HandlesStyle.HatchHandles2
        Me.Expandable = False
        Me.Font = New Font(FormTools.OSFont.Name, 8, FontStyle.Bold)
        Me.Brush = DiagramUtilities.DefaultLabelBackBrush
        Me.TextFormat = DiagramUtilities.CenteredStringFormat
        Me.RotateImage = True
        Me.RotateText = True
    End Sub
    Public Sub Initialize(entityRepresented As IEntityWithGUI, ByVal parentDiagram As MindFusion.Diagramming.DiagramPage) Implements IEntityGUI.Initialize
        Me.m_EntityRepresented = entityRepresented
        Me.Tag = Me.m_EntityRepresented
        ' Added before refreshing because UpdateBounds reads Me.Parent, which refers to the page
        ' only after the node is in its Nodes collection.
        parentDiagram.Nodes.Add(Me)     'add it here to trigger events to update connectors
        Me.RefreshPropertiesFromEntity()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' get the entity that the pictogram is representing
    ''' </summary>
    Public ReadOnly Property EntityRepresented As IEntityWithGUI Implements IEntityGUI.EntityRepresented
        Get
            If Me.m_EntityRepresented Is Nothing Then
                Throw New ApplicationException("Pictogram has no associated Entity.")
            Else
                Return Me.m_EntityRepresented
            End If
        End Get
    End Property

    ''' <summary>
    ''' get the map label that the pictogram is representing
    ''' </summary>
    Public ReadOnly Property MapLabelRepresented As MapLabel
        Get
            If Me.m_MapLabel Is Nothing Then
                Throw New ApplicationException("Map label has no associated data.")
            Else
                Return Me.m_MapLabel
            End If
        End Get
    End Property

    ''' <summary>
    ''' text for details in main properties window, updated when this refreshed from Entity properties
    ''' </summary>
    Public ReadOnly Property DetailsTextForGUI As String Implements IEntityGUI.DetailsTextForGUI
        Get
            Return Me.m_detailsText
        End Get
    End Property

    ''' <summary>
    ''' update this graphical cue's properties AND any bound simulation model objects
    ''' </summary>
    Public Overridable Sub RefreshPropertiesFromEntity() Implements IEntityGUI.RefreshPropertiesFromEntity
        Try
            'update basic properties
            Me.UpdateText()
            Me.UpdateShapeAndColor()
            Me.UpdateBounds()
            Me.UpdateParentContainerFromEntity(Me.EntityRepresented.ParentContainer)

        Catch ex As Exception
            ' Any failure during the updates is rethrown with the entity's name, and the original
            ' exception is kept as the inner exception.
            Throw New ApplicationException(String.Format("Errors encountered while updating diagram for entity '{0}'", Me.EntityRepresented.Name), ex)
        End Try
    End Sub

    Protected Sub UpdateText()
        With Me.MapLabelRepresented
            'text itself
            If Not Me.Text = .DisplayText Then
                Me.Text = .DisplayText
            End If
            ' The node is handed the label's own Font object, and the label disposes that object
            ' when its font is replaced.
            If Not Me.Font.Equals(.textFont) Then
                Me.Font = .textFont
            End If
            If Not Me.m_textColor = .textColor Then
                Me.m_textColor = .textColor
                ' A new text brush is built only when the cached color differs from the label's.
                Me.TextBrush = New MindFusion.Drawing.SolidBrush(Me.m_textColor)
            End If
            'string format
            If Not Me.TextFormat.Equals(.TextStringFormat) Then
                ' The node is given the label's live StringFormat object, not a copy.
                Me.TextFormat = .TextStringFormat
            End If
            'tooltip
            If Not Me.ToolTip = .ToolTipForGUI Then
                Me.ToolTip = .ToolTipForGUI
            End If
            If Not Me.m_detailsText = .DetailsTextForGUI Then
                Me.m_detailsText = .DetailsTextForGUI
            End If
        End With
    End Sub
    Protected Sub UpdateShapeAndColor()
        With Me.MapLabelRepresented
            'shape
            If Not Me.Shape.Id = .ShapeID Then
                ' The label's ShapeID setter accepts only IDs that pass
                ' DiagramUtilities.IsShapeIDValid before they reach Shape.FromId here.
                Me.Shape = MindFusion.Diagramming.Shape.FromId(.ShapeID)
            End If

            'brush color
            Dim brushUpdated As Boolean = False
            If Not Me.m_baseFillColor = .BaseFillColor Then
                Me.m_baseFillColor = .BaseFillColor
                brushUpdated = True
            End If
            If Not Me.m_transparency = .fillAlphaTransparency Then
                Me.m_transparency = .fillAlphaTransparency
                brushUpdated = True
            End If
            If brushUpdated Then
                ' One brush covers both kinds of change; for example, white with alpha 128 gives a
                ' half-transparent white fill.
                Me.Brush = New MindFusion.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Me.m_transparency, Me.m_baseFillColor))
            End If
        End With
    End Sub
    Private Sub UpdateBounds()
        With Me.MapLabelRepresented
            'bounds
            If Not Me.Bounds = .Bounds Then Me.Bounds = .Bounds
            If Not Me.RotationAngle = .RotationAngle Then Me.RotationAngle = .RotationAngle

            'parent container resize needed
            If Not Me.Parent.AutoResize = 0 Then
                Me.Parent.ResizeToFitItem(Me)
            End If
        End With
    End Sub
#End Region

#Region "user access (menus, etc.)"
    ''' <summary>
    ''' return true if user can delete this item, set returnMessage with reason to display if false
    ''' </summary>
    Public Overridable Function AllowDelete(ByRef returnMessage As String) As Boolean Implements IEntityGUI.AllowDelete
        ' Labels can always be deleted, and returnMessage is left untouched.
        Return True
    End Function
#End Region
#Region "Delete"
    Public Overridable Sub Delete() Implements IEntityGUI.Delete
        'delete this pictogram display from parentDiagram
        Me.Parent.Selection.Clear()
        Me.Parent.Nodes.Remove(Me)
        'kill links to Parent simulation object
        Me.m_EntityRepresented = Nothing
        Me.m_MapLabel = Nothing
    End Sub
#End Region

End Class
