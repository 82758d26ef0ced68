' Holds the drawing settings of one diagram pictogram owned by an entity: shape, colours, size,
' font, text position, rotation, position in its picture box, parent container and, for node
' owners only, the lines drawn to the parent and step parent. The setters normalize input so that
' an unset value is kept as an empty Nullable or Nothing. The GetEffective methods turn unset
' values into DiagramUtilities defaults for drawing. Changes made through the setters are
' announced twice by NotifyPropertyChanged: once on the class's own event and once through
' INotifyPropertyChanged. The string-valued properties wrap the typed ones for editing and
' loading, and the SQL methods work as a set: the shared method declares the columns, the write
' method fills them from an instance, and the read method restores an instance from a record set.
Imports System.ComponentModel

Public Class PictogramModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Modes consulted by GetNodeVisibilityInGUI: FromParent follows the parent node's settings,
    ''' VisibleAlways shows the node whatever its ancestors do, and HiddenAlways fails every visible
    ''' branch.
    ''' </summary>
    Private Enum VisibilityOptions
        FromParent
        VisibleAlways
        HiddenAlways
    End Enum

    ''' <summary>
    ''' Carries the same name that PropertyChanged carries, so a listener can subscribe without
    ''' handling PropertyChangedEventArgs.
    ''' </summary>
    Public Event PictogramPropertyChanged(propertyName As String)
    ''' <summary>
    ''' Raised by ReadPictogramPropertiesFromRecordSet when a stored container name cannot be
    ''' resolved on the owner's map; a handler can resolve the name and pass the container to
    ''' UpdateParentContainer.
    ''' </summary>
    Public Event ParentContainerFromNameNeeded(newContainerName As String)
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every caller in this class passes an explicit name, so CallerMemberName applies only when
    ''' none is given; the same string goes to both events.
    ''' </summary>
    Private Sub NotifyPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = "")
        RaiseEvent PictogramPropertyChanged(propertyName)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Starts empty rather than Nothing, so IsNullOrWhiteSpace and comparisons see an unset shape.
    ''' </summary>
    Private m_ShapeID As String = String.Empty
    ''' <summary>
    ''' For these Nullable style fields, an empty value means unset, and the matching GetEffective
    ''' method then falls back to a DiagramUtilities default.
    ''' </summary>
    Private m_FillColor As Nullable(Of System.Drawing.Color)
    Private m_Size As Nullable(Of Double)
    Private m_FontColor As Nullable(Of System.Drawing.Color)
    Private m_textFont As System.Drawing.Font
    ''' <summary>
    ''' Begins as Unassigned; TextPositionAsString also falls back to Unassigned on input it cannot
    ''' parse.
    ''' </summary>
    Private m_textPosition As DiagramUtilities.TextPositions = DiagramUtilities.TextPositions.Unassigned
    Private m_ParentLineColour As Nullable(Of System.Drawing.Color)
    Private m_ParentLineWidth As Nullable(Of Double)
    Private m_StepParentLineColour As Nullable(Of System.Drawing.Color)
    Private m_StepParentLineWidth As Nullable(Of Double)
    Private m_PictureBoxLeft As Single
    Private m_PictureBoxTop As Single
    ''' <summary>
    ''' Changed only through UpdateParentContainer, which the reader calls when it resolves a
    ''' container name.
    ''' </summary>
    Private m_ParentContainer As MapContainerLabel
    Private m_OwningEntity As IEntityWithPrimaryDiagram
    ''' <summary>
    ''' Fixed at construction; gates the parent and step-parent line properties and the node-only
    ''' SQL columns.
    ''' </summary>
    Private m_OwnerIsNode As Boolean
    Private m_RotationAngle As Single = 0
    Private m_LowerNodesAreVisibleInGui As Boolean = True
    Private m_Visibility As VisibilityOptions = VisibilityOptions.FromParent
    Private m_VisibleInGUI As Boolean = True
    ''' <summary>
    ''' Cached by GetNodeVisibilityInGUI; child nodes read this flag from their parent instead of
    ''' recomputing it.
    ''' </summary>
    Private m_IsHiddenBecauseAncestorHidesDescendants As Boolean = False

    Sub New(owningEntity As IEntityWithPrimaryDiagram)
        m_OwningEntity = owningEntity
        ' Compares exact runtime types, so an owner whose type only derives from Node counts as
        ' not a node.
        If m_OwningEntity.GetType Is GetType(Node) Then
            m_OwnerIsNode = True
        Else
            m_OwnerIsNode = False
        End If
    End Sub

    Public ReadOnly Property OwnerIsNode As Boolean
        Get
            Return m_OwnerIsNode
        End Get
    End Property

    Public ReadOnly Property OwningNode As Node
        Get
            If Me.OwnerIsNode Then
                ' Returns the entity as a Node only when the constructor found it to be exactly a
                ' Node; any other owner gives Nothing.
                Return m_OwningEntity
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property PictureBoxLeft As Single
        Get
            Return m_PictureBoxLeft
        End Get
        Set(value As Single)
            ' Passes the current top so that only the left coordinate can change; this setter
            ' always requests notifications.
            UpdateCoordinates(value, Me.PictureBoxTop, True)
        End Set
    End Property

    Public Property PictureBoxTop As Single
        Get
            Return m_PictureBoxTop
        End Get
        Set(value As Single)
            UpdateCoordinates(Me.PictureBoxLeft, value, True)
        End Set
    End Property

    Public ReadOnly Property ParentContainer As MapContainerLabel
        Get
            Return m_ParentContainer
        End Get
    End Property

    Public ReadOnly Property ParentContainerName As String
        Get
            If Me.ParentContainer Is Nothing Then
                Return String.Empty
            Else
                Return Me.ParentContainer.Name
            End If
        End Get
    End Property

    ''' <summary>
    ''' Writes each coordinate only when it differs and raises a single "Coordinates" notification
    ''' if either one changed. Example: from (10,20), a call with (10,25) updates only the top and
    ''' notifies once, and repeating (10,25) raises nothing. The reader passes False, so restoring a
    ''' saved position stays silent.
    ''' </summary>
    Public Sub UpdateCoordinates(boxLeft As Single, boxTop As Single,
                                 RaiseNotifications As Boolean)
        Dim ChangeOccurred As Boolean = False
        If m_PictureBoxLeft <> boxLeft Then
            m_PictureBoxLeft = boxLeft
            ChangeOccurred = True
        End If
        If m_PictureBoxTop <> boxTop Then
            m_PictureBoxTop = boxTop
            ChangeOccurred = True
        End If
        If RaiseNotifications Then
            If ChangeOccurred Then
                NotifyPropertyChanged("Coordinates")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike UpdateCoordinates, this stores the container without comparing, so a notification is
    ''' raised even when the same container is passed again.
    ''' </summary>
    Public Sub UpdateParentContainer(newContainer As MapContainerLabel,
                                     RaiseNotifications As Boolean)
        m_ParentContainer = newContainer
        If RaiseNotifications Then
            NotifyPropertyChanged("ParentContainer")
        End If
    End Sub

    Public Property ShapeID As String
        Get
            Return m_ShapeID
        End Get
        Set(value As String)
            ' Blank input becomes String.Empty. A non-blank ID that
            ' DiagramUtilities.IsShapeIDValid rejects leaves the stored ID as it was, and the
            ' notification below still runs.
            If m_ShapeID <> value Then
                If String.IsNullOrWhiteSpace(value) Then
                    m_ShapeID = String.Empty
                Else
                    If DiagramUtilities.IsShapeIDValid(value) Then
                        m_ShapeID = value
                    Else
                    End If
                End If
                NotifyPropertyChanged("ShapeID")
            Else
            End If
        End Set
    End Property

    Public Property FillColor As Nullable(Of Drawing.Color)
        Get
            Return m_FillColor
        End Get
        Set(value As Nullable(Of Drawing.Color))
            ' Boxing a Nullable that has a value gives the Color, so a Color.Empty argument is
            ' stored as unset; an empty Nullable boxes to Nothing and stays unset.
            If Drawing.Color.Empty.Equals(value) Then value = New Nullable(Of Drawing.Color)
            ' Nullable.Equals treats two empty values as equal, so clearing an already unset
            ' colour raises no event.
            If Not m_FillColor.Equals(value) Then
                m_FillColor = value
                NotifyPropertyChanged("FillColor")
            Else
            End If
        End Set
    End Property

    Public Property PictogramSize As Nullable(Of Double)
        Get
            Return m_Size
        End Get
        Set(value As Nullable(Of Double))
            ' Comparing an empty Nullable with 0 gives Nothing, which If treats as False, so empty
            ' input stays empty. Zero, negative and NaN sizes fail the test and become unset.
            ' Example: -2 gives unset, while 3.5 is kept.
            If Not value > 0 Then value = New Nullable(Of Double)
            If Not m_Size.Equals(value) Then
                m_Size = value
                NotifyPropertyChanged("PictogramSize")
            Else
            End If
        End Set
    End Property

    Public Property textColor As Nullable(Of Drawing.Color)
        Get
            Return m_FontColor
        End Get
        Set(value As Nullable(Of Drawing.Color))
            ' Nullable.Equals with a boxed Color.Empty is true only when a value is present and
            ' empty, so Color.Empty is stored as unset, as in FillColor.
            If value.Equals(Drawing.Color.Empty) Then value = New Nullable(Of Drawing.Color)
            If Not m_FontColor.Equals(value) Then
                m_FontColor = value
                NotifyPropertyChanged("textColor")
            Else
            End If
        End Set
    End Property

    Public Property textFont As System.Drawing.Font
        Get
            Return m_textFont
        End Get
        Set(value As System.Drawing.Font)
            ' A null font clears the stored font and notifies only when a font had been set.
            If value IsNot Nothing Then
                If Not value.Equals(m_textFont) Then
                    m_textFont = value
                    NotifyPropertyChanged("textFont")
                Else
                End If
            ElseIf m_textFont IsNot Nothing Then
                m_textFont = Nothing
                NotifyPropertyChanged("textFont")
            End If
        End Set
    End Property

    Public Property textPosition As DiagramUtilities.TextPositions
        Get
            Return m_textPosition
        End Get
        Set(value As DiagramUtilities.TextPositions)
            If Not m_textPosition = value Then
                m_textPosition = value
                NotifyPropertyChanged("textPosition")
            Else
            End If
        End Set
    End Property

    Public Property ParentLineColour As Nullable(Of Drawing.Color)
        Get
            ' For owners that are not nodes, the getter reports unset and the setter ignores the
            ' value, so these line settings exist only for nodes.
            If Me.m_OwnerIsNode Then
                Return m_ParentLineColour
            Else
                Return New Nullable(Of Drawing.Color)
            End If
        End Get
        Set(value As Nullable(Of Drawing.Color))
            If Me.m_OwnerIsNode Then
                If value.Equals(Drawing.Color.Empty) Then value = New Nullable(Of Drawing.Color)
                If Not m_ParentLineColour.Equals(value) Then
                    m_ParentLineColour = value
                    NotifyPropertyChanged("ParentLineColour")
                Else
                End If
            End If
        End Set
    End Property

    Public Property ParentLineWidth As Nullable(Of Double)
        Get
            If Me.m_OwnerIsNode Then
                Return m_ParentLineWidth
            Else
                Return New Nullable(Of Double)
            End If
        End Get
        Set(value As Nullable(Of Double))
            If Me.m_OwnerIsNode Then
                ' Uses the same positivity rule as PictogramSize: widths of zero or less become
                ' unset.
                If Not value > 0 Then value = New Nullable(Of Double)
                If Not m_ParentLineWidth.Equals(value) Then
                    m_ParentLineWidth = value
                    NotifyPropertyChanged("ParentLineWidth")
                Else
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same node-only gating and Color.Empty normalization as ParentLineColour.
    ''' </summary>
    Public Property StepParentLineColour As Nullable(Of Drawing.Color)
        Get
            If Me.m_OwnerIsNode Then
                Return m_StepParentLineColour
            Else
                Return New Nullable(Of Drawing.Color)
            End If
        End Get
        Set(value As Nullable(Of Drawing.Color))
            If Me.m_OwnerIsNode Then
                If value.Equals(Drawing.Color.Empty) Then value = New Nullable(Of Drawing.Color)
                If Not m_StepParentLineColour.Equals(value) Then
                    m_StepParentLineColour = value
                    NotifyPropertyChanged("StepParentLineColour")
                Else
                End If
            End If
        End Set
    End Property

    Public Property StepParentLineWidth As Nullable(Of Double)
        Get
            If Me.m_OwnerIsNode Then
                Return m_StepParentLineWidth
            Else
                Return New Nullable(Of Double)
            End If
        End Get
        Set(value As Nullable(Of Double))
            If Me.m_OwnerIsNode Then
                If Not value > 0 Then value = New Nullable(Of Double)
                If Not m_StepParentLineWidth.Equals(value) Then
                    m_StepParentLineWidth = value
                    NotifyPropertyChanged("StepParentLineWidth")
                Else
                End If
            End If
        End Set
    End Property

    Public Function GetEffectiveShape() As Global.MindFusion.Diagramming.Shape
        ' Returns the effective shape for this pictogram.
        ' If ShapeID is not set, returns the default shape.
        If Not String.IsNullOrWhiteSpace(Me.ShapeID) Then
            Return Global.MindFusion.Diagramming.Shape.FromId(Me.ShapeID)
        End If
        Return DiagramUtilities.DefaultShape
    End Function

    Public Function GetEffectiveFillColor() As System.Drawing.Color
        If Me.FillColor.HasValue Then
            Return Me.FillColor.Value
        End If
        Return DiagramUtilities.DefaultFillColor
    End Function

    Public Function GetEffectiveSize() As Double
        If Me.PictogramSize.HasValue Then
            Return Me.PictogramSize.Value
        End If
        Return DiagramUtilities.DefaultSize
    End Function

    Public Function GetEffectiveTextColor() As System.Drawing.Color
        If Me.textColor.HasValue Then
            Return Me.textColor.Value
        End If
        Return DiagramUtilities.DefaultTextColor
    End Function

    Public Function GetEffectiveTextFont() As System.Drawing.Font
        If Me.textFont IsNot Nothing Then
            Return Me.textFont
        End If
        Return DiagramUtilities.DefaultTextFont
    End Function

    Public Function GetEffectiveTextPosition() As DiagramUtilities.TextPositions
        ' Compared with an enum, Nothing is its zero value, so the default is used whenever
        ' textPosition holds the zero-valued member.
        If Me.textPosition <> Nothing Then
            Return Me.textPosition
        End If
        Return DiagramUtilities.DefaultTextPosition
    End Function

    ''' <summary>
    ''' This method and the step-parent variant both fall back to the production line colour; for
    ''' owners that are not nodes, ParentLineColour is always unset, so the default is returned.
    ''' </summary>
    Public Function GetParentLineColorOrDefault() As Color
        If Me.ParentLineColour.HasValue Then
            Return Me.ParentLineColour.Value
        End If
        Return DiagramUtilities.DefaultProductionLineColor
    End Function

    ''' <summary>
    ''' The stored Double is narrowed to Single for drawing; an unset width takes
    ''' DefaultParentLineWeight.
    ''' </summary>
    Public Function GetEffectiveParentLineWeight() As Single
        If Me.ParentLineWidth.HasValue Then
            Return CSng(Me.ParentLineWidth.Value)
        End If
        Return DiagramUtilities.DefaultParentLineWeight
    End Function

    ' Step Parent Line Colour
    Public Function GetStepParentLineColorOrDefault() As Color
        If Me.StepParentLineColour.HasValue Then
            Return Me.StepParentLineColour.Value
        End If
        Return DiagramUtilities.DefaultProductionLineColor
    End Function

    ''' <summary>
    ''' Unlike the colour, an unset step-parent width has its own default.
    ''' </summary>
    Public Function GetEffectiveStepParentLineWeight() As Single
        If Me.StepParentLineWidth.HasValue Then
            Return CSng(Me.StepParentLineWidth.Value)
        End If
        Return DiagramUtilities.DefaultStepParentLineWeight
    End Function

    Public Property RotationAngle As Single
        Get
            Return m_RotationAngle
        End Get
        Set(value As Single)
            ' Uses an exact floating-point comparison, so any difference, however small, raises
            ' the notification.
            If m_RotationAngle <> value Then
                m_RotationAngle = value
                NotifyPropertyChanged("RotationAngle")
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears the styling fields directly, bypassing the setters, so no change events are raised;
    ''' coordinates, container, text position and rotation keep their values.
    ''' </summary>
    Public Sub Delete()
        m_ShapeID = Nothing
        m_FillColor = Nothing
        m_Size = Nothing
        m_FontColor = Nothing
        m_textFont = Nothing
        m_ParentLineColour = Nothing
        m_ParentLineWidth = Nothing
        m_StepParentLineColour = Nothing
        m_StepParentLineWidth = Nothing
    End Sub

    ''' <summary>
    ''' Copies through the target's setters, so the target normalizes the values and raises its own
    ''' change events; coordinates and the parent container are not copied. When either pictogram is
    ''' not owned by a node, the line settings do not carry over: a non-node source reads them as
    ''' unset, which clears them on a node target, and a non-node target ignores them.
    ''' </summary>
    Public Sub CopySettingsTo(AnotherPictogramModel As PictogramModel)
        AnotherPictogramModel.ShapeID = Me.ShapeID
        AnotherPictogramModel.FillColor = Me.FillColor
        AnotherPictogramModel.PictogramSize = Me.PictogramSize
        AnotherPictogramModel.textColor = Me.textColor
        AnotherPictogramModel.textFont = Me.textFont
        AnotherPictogramModel.textPosition = Me.textPosition
        AnotherPictogramModel.ParentLineColour = Me.ParentLineColour
        AnotherPictogramModel.ParentLineWidth = Me.ParentLineWidth
        AnotherPictogramModel.StepParentLineColour = Me.StepParentLineColour
        AnotherPictogramModel.StepParentLineWidth = Me.StepParentLineWidth
        AnotherPictogramModel.RotationAngle = Me.RotationAngle
    End Sub

    Public ReadOnly Property LowerNodesAreVisibleInGui As Boolean
        Get
            Return m_LowerNodesAreVisibleInGui
        End Get
    End Property

    Public ReadOnly Property VisibleInGUI As Boolean
        Get
            Return m_VisibleInGUI
        End Get
    End Property

    Friend ReadOnly Property IsHiddenBecauseAncestorHidesDescendants As Boolean
        Get
            Return m_IsHiddenBecauseAncestorHidesDescendants
        End Get
    End Property

    ''' <summary>
    ''' Computes and caches whether the owning node shows in the GUI. A head node or a VisibleAlways
    ''' node is visible; a FromParent node is visible only when its parent lets lower nodes show and
    ''' is not itself hidden by an ancestor. Because the parent's cached flags are read rather than
    ''' recomputed, parents must be evaluated before their children.
    ''' </summary>
    Private Function GetNodeVisibilityInGUI() As Boolean
        ' OrElse stops at a head node or a VisibleAlways node, but And evaluates every term inside
        ' the parentheses, so ParentNode is dereferenced for every other node, HiddenAlways ones
        ' included.
        If Me.OwningNode.IsHeadNode OrElse
            Me.m_Visibility = VisibilityOptions.VisibleAlways OrElse
            (Me.m_Visibility = VisibilityOptions.FromParent And
             Me.OwningNode.ParentNode.PictogramProps.LowerNodesAreVisibleInGui And
             Not Me.OwningNode.ParentNode.PictogramProps.IsHiddenBecauseAncestorHidesDescendants) Then
            Me.m_VisibleInGUI = True
            Me.m_IsHiddenBecauseAncestorHidesDescendants = False
        Else
            Me.m_VisibleInGUI = False
            ' Records whether a hidden node's cause lies above it. Example: a HiddenAlways child
            ' of a parent whose lower nodes are not visible gets the flag True, so its own
            ' FromParent children hide too; under a fully visible parent the flag is False, and
            ' its FromParent children can still be visible.
            If Not Me.OwningNode.ParentNode.PictogramProps.LowerNodesAreVisibleInGui Or
                Me.OwningNode.ParentNode.PictogramProps.IsHiddenBecauseAncestorHidesDescendants Then
                Me.m_IsHiddenBecauseAncestorHidesDescendants = True
            Else
                Me.m_IsHiddenBecauseAncestorHidesDescendants = False
            End If
        End If
        Return Me.m_VisibleInGUI
    End Function
    ''' <summary>
    ''' Declares the columns, with empty values, that WritePictogramPropertiesToSqlInsertion later
    ''' fills by name. The five node-only columns are added only when IsForNode is True, and the
    ''' writer fills them only for node owners, so both calls need matching ownership.
    ''' </summary>
    Friend Shared Sub AddPictogramPropertiesToSQLInsertion(ByRef SQLInsertStringToUse As SqlInsertion, IsForNode As Boolean)
        With SQLInsertStringToUse
            .AddField("PictureBoxTop", Nothing, FutureDataType.ftInteger)
            .AddField("PictureBoxLeft", Nothing, FutureDataType.ftInteger)
            .AddField("ShapeID", Nothing, FutureDataType.ftString)
            .AddField("FillColor", Nothing, FutureDataType.ftString)
            .AddField("PictogramSize", Nothing, FutureDataType.ftdouble)
            .AddField("RotationAngle", Nothing, FutureDataType.ftdouble)
            .AddField("TextFontFamilyName", Nothing, FutureDataType.ftString)
            .AddField("TextFontSizeInPoint", Nothing, FutureDataType.ftdouble)
            .AddField("TextIsBold", Nothing, FutureDataType.ftBoolean)
            .AddField("TextIsItalic", Nothing, FutureDataType.ftBoolean)
            .AddField("TextColorName", Nothing, FutureDataType.ftString)
            .AddField("TextPosition", Nothing, FutureDataType.ftString)
            If IsForNode Then
                .AddField("SkipVisibilityCheck", Nothing, FutureDataType.ftBoolean)
                .AddField("ParentLineColour", Nothing, FutureDataType.ftString)
                .AddField("ParentLineWidth", Nothing, FutureDataType.ftInteger)
                .AddField("StepParentLineColour", Nothing, FutureDataType.ftString)
                .AddField("StepParentLineWidth", Nothing, FutureDataType.ftInteger)
            End If
            .AddField("ParentContainer", Nothing, FutureDataType.ftString)
        End With
    End Sub

    ''' <summary>
    ''' Missing values are written in forms that the reader turns back into unset. ToHtml of an
    ''' unset colour gives an empty string, and an unset size or width is written as 0. Example: an
    ''' unset PictogramSize writes 0, and reading 0 back through the PictogramSize setter leaves it
    ''' unset.
    ''' </summary>
    Friend Sub WritePictogramPropertiesToSqlInsertion(ByRef SQLInsertStringToUse As SqlInsertion)
        With SQLInsertStringToUse
            If Me.OwnerIsNode Then
                ' Written for node owners only; the reader does not read this column back.
                .ChangeValue("SkipVisibilityCheck", True)
            End If
            .ChangeValue("PictureBoxTop", Me.PictureBoxTop)
            .ChangeValue("PictureBoxLeft", Me.PictureBoxLeft)
            .ChangeValue("ShapeID", Me.ShapeID)
            .ChangeValue("FillColor", Drawing.ColorTranslator.ToHtml(Me.FillColor.GetValueOrDefault))
            .ChangeValue("PictogramSize", Me.PictogramSize.GetValueOrDefault)
            .ChangeValue("RotationAngle", Me.RotationAngle)
            ' Without a font, all four font columns are written as Nothing, and the reader treats
            ' an empty family name as no font.
            If Not Me.textFont Is Nothing Then
                .ChangeValue("TextFontFamilyName", Me.textFont.FontFamily.Name)
                .ChangeValue("TextFontSizeInPoint", Me.textFont.SizeInPoints)
                .ChangeValue("TextIsBold", Me.textFont.Bold)
                .ChangeValue("TextIsItalic", Me.textFont.Italic)
            Else
                .ChangeValue("TextFontFamilyName", Nothing)
                .ChangeValue("TextFontSizeInPoint", Nothing)
                .ChangeValue("TextIsBold", Nothing)
                .ChangeValue("TextIsItalic", Nothing)
            End If
            If Me.textColor.HasValue Then
                .ChangeValue("TextColorName", Drawing.ColorTranslator.ToHtml(Me.textColor.GetValueOrDefault))
            Else
                .ChangeValue("TextColorName", Nothing)
            End If

            ' Stored as the member's name, which TextPositionAsString parses back without regard
            ' to case.
            .ChangeValue("TextPosition", Me.textPosition.ToString)
            If Me.m_OwnerIsNode Then
                .ChangeValue("ParentLineColour", Drawing.ColorTranslator.ToHtml(Me.ParentLineColour.GetValueOrDefault))
                .ChangeValue("ParentLineWidth", Me.ParentLineWidth.GetValueOrDefault)
                .ChangeValue("StepParentLineColour", Drawing.ColorTranslator.ToHtml(Me.StepParentLineColour.GetValueOrDefault))
                .ChangeValue("StepParentLineWidth", Me.StepParentLineWidth.GetValueOrDefault)
            End If
            .ChangeValue("ParentContainer", Me.ParentContainerName)
        End With
    End Sub

    ''' <summary>
    ''' Reads back what WritePictogramPropertiesToSqlInsertion wrote. The container is looked up by
    ''' name on the owner's map; when that map or container is not there yet, listeners are asked.
    ''' </summary>
    Friend Sub ReadPictogramPropertiesFromRecordSet(RS As FutureRecordSet)
        ' Coordinates are restored silently, but the other values go through their setters, so
        ' loading raises change events; the string-named properties notify even when nothing
        ' changes. A DBNull size or width comes back as 0 and ends up unset.
        UpdateCoordinates(CSng(RemoveDBNulls(RS.Fields("PictureBoxLeft").Value, 0.0)), CSng(RemoveDBNulls(RS.Fields("PictureBoxTop").Value, 0.0)), False)
        ShapeID = RemoveDBNullsFromString(RS.Fields("ShapeID").Value)
        FillColorName = RemoveDBNullsFromString(RS.Fields("FillColor").Value)
        PictogramSize = RemoveDBNulls(RS.Fields("PictogramSize").Value, 0.0)
        RotationAngle = CSng(RemoveDBNulls(RS.Fields("RotationAngle").Value, 0.0))
        Dim FontFamilyName As String = RemoveDBNullsFromString(RS.Fields("TextFontFamilyName").Value)
        If FontFamilyName = "" Then
            textFont = Nothing
        Else
            ' FontStyle.Regular is zero, so combining with Or keeps only the flags that are set.
            ' Example: bold True and italic False give Bold, and both True give Bold Or Italic.
            Dim Style As Drawing.FontStyle = If(RemoveDBNullsFromBoolean(RS.Fields("TextIsBold").Value), Drawing.FontStyle.Bold, Drawing.FontStyle.Regular) Or
                If(RemoveDBNullsFromBoolean(RS.Fields("TextIsItalic").Value), Drawing.FontStyle.Italic, Drawing.FontStyle.Regular)
            ' A missing size falls back to 8.25 points.
            textFont = New Drawing.Font(FontFamilyName, CSng(RemoveDBNulls(RS.Fields("TextFontSizeInPoint").Value, 8.25)), Style, Drawing.GraphicsUnit.Point)
        End If
        TextColorName = RemoveDBNullsFromString(RS.Fields("TextColorName").Value)
        TextPositionAsString = RemoveDBNullsFromString(RS.Fields("TextPosition").Value)
        ' Reads the node-only columns only for node owners, matching the columns the writer fills.
        If Me.m_OwnerIsNode Then
            ParentLineColourName = RemoveDBNullsFromString(RS.Fields("ParentLineColour").Value)
            ParentLineWidth = RemoveDBNulls(RS.Fields("ParentLineWidth").Value, 0.0)
            StepParentLineColourName = RemoveDBNullsFromString(RS.Fields("StepParentLineColour").Value)
            StepParentLineWidth = RemoveDBNulls(RS.Fields("StepParentLineWidth").Value, 0.0)
        End If
        Dim ContainerName As String = RemoveDBNullsFromString(RS.Fields("ParentContainer").Value)
        ' Only owners implementing IEntityWithGUI supply a map; for any other owner Map is
        ' Nothing, so a non-empty container name goes to the ParentContainerFromNameNeeded event.
        Dim Map As IEntityWithMapGUI = If(TypeOf m_OwningEntity Is IEntityWithGUI, DirectCast(m_OwningEntity, IEntityWithGUI).parentEntity, Nothing)
        If ContainerName = "" Then
            UpdateParentContainer(Nothing, False)
        ElseIf Map IsNot Nothing AndAlso Map.MapModel IsNot Nothing AndAlso Map.MapModel.MapContainerFoundFromName(ContainerName) IsNot Nothing Then
            UpdateParentContainer(Map.MapModel.MapContainerFoundFromName(ContainerName), False)
        Else
            ' In this branch the current container stays as it was; resolving it is left to the
            ' event's handlers.
            RaiseEvent ParentContainerFromNameNeeded(ContainerName)
        End If
    End Sub

    ' String properties for special Colors as Strings 
    Public Property FillColorName As String
        Get
            ' An unset colour reads as an empty string, because ToHtml of the default Color gives
            ' one.
            Return Drawing.ColorTranslator.ToHtml(Me.FillColor.GetValueOrDefault)
        End Get
        Set(value As String)
            ' Notifies FillColorName on every assignment, even when FillColor is unchanged and
            ' raises nothing itself.
            Me.FillColor = DiagramUtilities.TryGetColor(value)
            NotifyPropertyChanged("FillColorName")
        End Set
    End Property

    Public Property PictogramSizeAsString As String
        Get
            If Me.PictogramSize.HasValue Then
                Return Me.PictogramSize.Value.ToString
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            ' Double.TryParse uses the current culture; text that does not parse, and parsed
            ' values of zero or less, leave the size unset.
            Dim SizeAsDouble As Double
            If Double.TryParse(value, SizeAsDouble) Then
                Me.PictogramSize = SizeAsDouble
            Else
                PictogramSize = Nothing
            End If
            NotifyPropertyChanged("PictogramSizeAsString")
        End Set
    End Property

    Public Property TextColorName As String
        Get
            Return Drawing.ColorTranslator.ToHtml(Me.textColor.GetValueOrDefault)
        End Get
        Set(value As String)
            Me.textColor = DiagramUtilities.TryGetColor(value)
            NotifyPropertyChanged("TextColorName")
        End Set
    End Property

    Public Property TextFontDescription As String
        Get
            Dim TextConverter As New System.Drawing.FontConverter
            Return TextConverter.ConvertToInvariantString(Me.textFont)
        End Get
        Set(value As String)
            ' Parsed with the invariant culture, so the text must be in the invariant format that
            ' the getter produces.
            Dim TextConverter As New System.Drawing.FontConverter
            Me.textFont = DirectCast(TextConverter.ConvertFromInvariantString(value), System.Drawing.Font)
            NotifyPropertyChanged("TextFontDescription")
        End Set
    End Property

    Public Property TextPositionAsString As String
        Get
            ' Returns an empty string when textPosition holds the enum's zero-valued member,
            ' because Nothing here means that value.
            If Me.textPosition = Nothing Then
                Return String.Empty
            Else
                Return Me.textPosition.ToString
            End If
        End Get
        Set(value As String)
            Dim NewTextPositionValue As DiagramUtilities.TextPositions
            ' Parsing ignores case and also accepts numeric strings; text that is neither resets
            ' the position to Unassigned.
            If System.Enum.TryParse(value, True, NewTextPositionValue) Then
                textPosition = NewTextPositionValue
            Else
                Me.textPosition = DiagramUtilities.TextPositions.Unassigned
            End If
            NotifyPropertyChanged("TextPositionAsString")
        End Set
    End Property

    Public Property ParentLineColourName As String
        Get
            Return Drawing.ColorTranslator.ToHtml(Me.ParentLineColour.GetValueOrDefault)
        End Get
        Set(value As String)
            ' For an owner that is not a node, the colour setter ignores the value, but this
            ' notification is still raised.
            Me.ParentLineColour = DiagramUtilities.TryGetColor(value)
            NotifyPropertyChanged("ParentLineColourName")
        End Set
    End Property

    Public Property ParentLineWidthAsString As String
        Get
            If Me.ParentLineWidth.HasValue Then
                Return Me.ParentLineWidth.Value.ToString
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            Dim LineWeight As Double
            ' Follows the same rules as PictogramSizeAsString: text that does not parse, or a
            ' width of zero or less, leaves the width unset, and a non-node owner keeps it unset.
            If Double.TryParse(value, LineWeight) Then
                Me.ParentLineWidth = LineWeight
            Else
                Me.ParentLineWidth = Nothing
            End If
            NotifyPropertyChanged("ParentLineWidthAsString")
        End Set
    End Property

    Public Property StepParentLineColourName As String
        Get
            Return Drawing.ColorTranslator.ToHtml(Me.StepParentLineColour.GetValueOrDefault)
        End Get
        Set(value As String)
            Me.StepParentLineColour = DiagramUtilities.TryGetColor(value)
            NotifyPropertyChanged("StepParentLineColourName")
        End Set
    End Property

    Public Property StepParentLineWidthAsString As String
        Get
            If Me.StepParentLineWidth.HasValue Then
                Return Me.StepParentLineWidth.Value.ToString
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            Dim LineWeight As Double
            If Double.TryParse(value, LineWeight) Then
                Me.StepParentLineWidth = LineWeight
            Else
                Me.StepParentLineWidth = Nothing
            End If
            NotifyPropertyChanged("StepParentLineWidthAsString")
        End Set
    End Property

End Class
