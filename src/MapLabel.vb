' Keeps a map label as a model entity: its text (the entity name), font, alignments, shape,
' colors, fill alpha, bounds and rotation, plus links to the map-owning parent entity and an
' optional container. Setting parentEntity moves the label between parents' MapModel.MapLabels
' lists and raises the model's added and removed events, and construction, deletion and scenario
' loading all go through that setter. Property setters raise change notifications only when a
' value really changes, and MapLabelPictogram's refresh reads these same properties. Saving pairs
' GetSqlInsertion, which defines the GUIMapLabels fields, with WritePropertiesToSqlInsertion,
' which fills them; ReadPropertiesFromRecordSet reverses this, and three overridable hooks let
' derived classes add their own fields.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Text

Public Class MapLabel
    Inherits EntityInModel
    Implements IEntityWithGUI
    Implements IDisposable

    ''' <summary>
    ''' Owner whose MapModel.MapLabels list holds this label; it is changed only through the
    ''' parentEntity setter, which keeps that list in step.
    ''' </summary>
    Private m_ParentEntity As IEntityWithMapGUI
    ''' <summary>
    ''' Owned by this label: the textFont setter and Dispose free it, so a font handed to textFont
    ''' belongs to the label from then on.
    ''' </summary>
    Protected m_Font As Font
    ''' <summary>
    ''' Holds both text alignments; the alignment properties read and write this object in place
    ''' rather than replacing it.
    ''' </summary>
    Protected m_stringFormat As StringFormat
    Protected m_ShapeID As String
    Protected m_textColor As Color
    Protected m_baseFillColor As Color
    Protected m_bounds As RectangleF
    ''' <summary>
    ''' Alpha of the fill, clamped to 0–255 by fillAlphaTransparency; 255 is opaque and 0 fully
    ''' transparent.
    ''' </summary>
    Protected m_fillTransparency As Integer
    Protected m_RotationAngle As Single
    ''' <summary>
    ''' Set only by updateContainerFromGUI and by scenario loading, and neither raises a change
    ''' notification.
    ''' </summary>
    Protected m_ParentContainer As MapContainerLabel

    ''' <summary>
    ''' This path skips Initialize, so the font, string format and shape ID stay unset until
    ''' assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.m_UsesAutomaticSchema = False
    End Sub
    ''' <summary>
    ''' parentMap must not be Nothing, since its ParentModel is read first. Passing newBounds marks
    ''' the label as drawn by the user; leaving it out gives an empty rectangle at the origin.
    ''' </summary>
    Public Sub New(ByVal parentMap As IEntityWithMapGUI, ByVal Name As String, Optional newBounds As RectangleF? = Nothing)
        MyBase.New(parentMap.ParentModel, Name)
        Me.m_UsesAutomaticSchema = False
        If newBounds.HasValue Then
            Me.m_DrawnByUser = True
        Else
            Me.m_DrawnByUser = False
        End If
        ' Defaults are set before the parent is assigned, because assigning the parent adds the
        ' label to the parent's list and raises the added event, so listeners get a label whose
        ' font and format already exist.
        Me.Initialize(newBounds.GetValueOrDefault())
        Me.parentEntity = parentMap
    End Sub
    ''' <summary>
    ''' Runs only from the parented constructor and is overridable for other starting values; the
    ''' fill starts opaque white, the text black and the shape "Rectangle".
    ''' </summary>
    Protected Overridable Sub Initialize(newBounds As RectangleF)
        Me.m_bounds = newBounds
        Me.m_Font = New Font(FormTools.OSFont, FontStyle.Regular)
        Me.m_stringFormat = DiagramUtilities.CenteredStringFormat
        Me.m_ShapeID = "Rectangle"
        Me.m_textColor = Color.Black
        Me.m_baseFillColor = Color.White
        Me.m_fillTransparency = 255
    End Sub

#Region "collections overridable from base class"
    ''' <summary>
    ''' collection of other entities in parent simulation model
    ''' </summary>
    Friend Overrides ReadOnly Property CollectionOfParentModel As System.Collections.IList
        Get
            ' Labels are not kept in a model-wide collection; they live in the parent's
            ' MapModel.MapLabels list, managed by the two methods below.
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Called by the parentEntity setter after the new parent is stored; it adds the label to that
    ''' parent's map list and tells the model. It does nothing without a parent.
    ''' </summary>
    Public Overridable Sub AddMeToCollectionOfParentEntityWithMap()
        If Me.parentEntity IsNot Nothing Then
            Me.parentEntity.MapModel.MapLabels.Add(Me)
            Me.ParentModel.RaiseEntityAdded(New FutureEventArgs(Me))
        End If
    End Sub
    ''' <summary>
    ''' Called by the parentEntity setter while the old parent is still stored, since it reads
    ''' parentEntity to find the list to remove from.
    ''' </summary>
    Public Overridable Sub RemoveMeFromCollectionOfParentEntityWithMap()
        If Me.parentEntity IsNot Nothing Then
            Me.parentEntity.MapModel.MapLabels.Remove(Me)
            Me.ParentModel.RaiseEntityRemoved(New FutureEventArgs(Me))
        End If
    End Sub
#End Region

#Region "delete routines"
    ''' <summary>
    ''' Clearing the parent goes through the setter, which removes the label from the map list and
    ''' raises the removed event; disposal comes second, so the font and format are freed only after
    ''' the label is unlinked.
    ''' </summary>
    Protected Overrides Sub Delete_EntitySpecific()
        'remove parent link
        Me.parentEntity = Nothing
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' The target must be a MapLabel, or CType throws InvalidCastException. Bounds are copied as
    ''' well, so the copy sits at the same place.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(ByVal AnotherEntityInRun As Entity)
        MyBase.CopySettingsTo(AnotherEntityInRun)
        Dim CastedEntity As MapLabel = CType(AnotherEntityInRun, MapLabel)
        With CastedEntity
            ' A clone is handed over because the target's setter takes ownership and later
            ' disposes its font; sharing one Font would let either label dispose the other's.
            Dim copiedFont As Font = CType(Me.textFont.Clone(), Font)
            .textFont = copiedFont
            ' If the target's font already equalled the clone, the setter kept its own font and
            ' never took the clone, so the clone is freed here.
            If .textFont IsNot copiedFont Then copiedFont.Dispose()
            ' The alignments are set on the target's own StringFormat object; the object itself is
            ' not copied.
            .textHorizontalAlignment = Me.textHorizontalAlignment
            .textVerticalAlignment = Me.textVerticalAlignment
            .ShapeID = Me.ShapeID
            .textColor = Me.textColor
            .BaseFillColor = Me.BaseFillColor
            .fillAlphaTransparency = Me.fillAlphaTransparency
            .Bounds = Me.Bounds
            .RotationAngle = Me.RotationAngle
        End With
    End Sub
#End Region

#Region "dataset calculation schema load"
    ''' <summary>
    ''' Also used as the column name for the label's Name when saving and loading.
    ''' </summary>
    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "MapLabel"
    End Function
    Friend Overrides Function DatabaseTableName() As String
        Return "GUIMapLabels"
    End Function
    Friend Overrides ReadOnly Property HasScenarioProperties() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region


#Region "link to parentEntityWithMap"
    ''' <summary>
    ''' true if this Entity is drawn specifically by a user on the screen,
    ''' false if it was created caluclated by the model and drawn automatically in the program
    ''' </summary>
    Private m_DrawnByUser As Boolean
    ''' <summary>
    ''' Fixed at construction: true only when bounds were passed to the parented constructor.
    ''' </summary>
    Public ReadOnly Property DrawnByUser As Boolean
        Get
            Return Me.m_DrawnByUser
        End Get
    End Property
    ''' <summary>
    ''' Link to other items in model
    ''' </summary>
    Public Property parentEntity As IEntityWithMapGUI Implements IEntityWithGUI.parentEntity
        Get
            Return Me.m_ParentEntity
        End Get
        Set(value As IEntityWithMapGUI)
            ' The comparison is by reference, so reassigning the same parent does nothing and adds
            ' no duplicate list entry or event.
            If Not Me.m_ParentEntity Is value Then
                'remove from old parent
                If Me.m_ParentEntity IsNot Nothing Then
                    ' Removal happens before the field changes because the remove method finds the
                    ' list through parentEntity.
                    Me.RemoveMeFromCollectionOfParentEntityWithMap()
                End If

                Me.m_ParentEntity = value

                'add to new parent
                If Me.m_ParentEntity IsNot Nothing Then
                    ' Setting Nothing stops here and leaves the label in no list; deletion unlinks
                    ' the label this way.
                    Me.AddMeToCollectionOfParentEntityWithMap()
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ParentContainer As MapContainerLabel Implements IEntityWithGUI.ParentContainer
        Get
            Return Me.m_ParentContainer
        End Get
    End Property
    ''' <summary>
    ''' Stores the container without raising a change notification.
    ''' </summary>
    Public Sub updateContainerFromGUI(newValue As MapContainerLabel) Implements IEntityWithGUI.updateContainerFromGUI
        Me.m_ParentContainer = newValue
    End Sub
#End Region

#Region "MapLabelGUI"
    ''' <summary>
    ''' The shown text is always the entity name; there is no separate caption.
    ''' </summary>
    Public ReadOnly Property DisplayText As String
        Get
            Return Me.Name
        End Get
    End Property
    Public Property textFont As Font
        Get
            Return Me.m_Font
        End Get
        Set(ByVal Value As Font)
            ' Uses Font value equality, so a font that is equal but a distinct object is ignored
            ' and stays owned by the caller. Otherwise the label takes the new font and disposes
            ' the old one, so anything still holding the old object then has a disposed font.
            If Not Me.m_Font.Equals(Value) Then
                Dim oldFont As Font = Me.m_Font
                Me.m_Font = Value
                oldFont.Dispose()
                Me.NotifyPropertyChanged("textFont")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the live object, not a copy; changes made through it raise no change notifications.
    ''' </summary>
    Public ReadOnly Property TextStringFormat As StringFormat
        Get
            Return Me.m_stringFormat
        End Get
    End Property
    Public Property textVerticalAlignment As StringAlignment
        Get
            Return Me.m_stringFormat.LineAlignment
        End Get
        Set(ByVal Value As StringAlignment)
            ' LineAlignment is the vertical placement in a GDI+ StringFormat.
            If Me.m_stringFormat.LineAlignment <> Value Then
                Me.m_stringFormat.LineAlignment = Value
                Me.NotifyPropertyChanged("textVerticalAlignment")
            End If
        End Set
    End Property
    Public Property textHorizontalAlignment As StringAlignment
        Get
            Return Me.m_stringFormat.Alignment
        End Get
        Set(ByVal Value As StringAlignment)
            ' Alignment is the horizontal placement in a GDI+ StringFormat.
            If Me.m_stringFormat.Alignment <> Value Then
                Me.m_stringFormat.Alignment = Value
                Me.NotifyPropertyChanged("textHorizontalAlignment")
            End If
        End Set
    End Property
    Public Overridable Property ShapeID As String
        Get
            Return Me.m_ShapeID
        End Get
        Set(value As String)
            ' Unknown IDs are ignored without error and the current shape is kept, so an invalid
            ' stored ID leaves the shape unchanged when loading.
            If Me.ShapeID <> value AndAlso DiagramUtilities.IsShapeIDValid(value) Then
                Me.m_ShapeID = value
                Me.NotifyPropertyChanged("ShapeID")
            End If
        End Set
    End Property
    Public Property textColor As Color
        Get
            Return Me.m_textColor
        End Get
        Set(ByVal Value As Color)
            If Not Me.m_textColor.Equals(Value) Then
                Me.m_textColor = Value
                Me.NotifyPropertyChanged("textColor")
            End If
        End Set
    End Property
    Public Property BaseFillColor As Color
        Get
            Return Me.m_baseFillColor
        End Get
        Set(ByVal Value As Color)
            If Not Me.m_baseFillColor.Equals(Value) Then
                Me.m_baseFillColor = Value
                Me.NotifyPropertyChanged("BaseFillColor")
            End If
        End Set
    End Property
    Public Property fillAlphaTransparency As Integer
        Get
            Return Me.m_fillTransparency
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range values are clamped, not rejected: 300 becomes 255 and -5 becomes 0. The
            ' notification fires only if the clamped value differs from the stored one.
            If Value < 0 Then Value = 0
            If Value > 255 Then Value = 255
            If Me.m_fillTransparency <> Value Then
                Me.m_fillTransparency = Value
                Me.NotifyPropertyChanged("fillAlphaTransparency")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Transparency in percent (0 = opaque, 100 = transparent)
    ''' </summary>
    Public Property TransparencyPercentage As Double
        Get
            ' Maps alpha 255 to 0 % and alpha 0 to 100 %; for example, alpha 128 gives 100 -
            ' 50.196, about 49.8 %.
            Return 100 - (Me.fillAlphaTransparency / 2.55)
        End Get
        Set(ByVal Value As Double)
            If Value < 0 Then Value = 0
            If Value > 100 Then Value = 100
            ' The percentage is clamped, then converted with CInt, which rounds halves to even: 25
            ' % gives 191.25 → 191, and 50 % gives 127.5 → 128. Going through
            ' fillAlphaTransparency clamps again and raises that property's notification.
            Me.fillAlphaTransparency = CInt(255 - 2.55 * Value)
        End Set
    End Property
    Public Property Bounds As System.Drawing.RectangleF
        Get
            Return Me.m_bounds
        End Get
        Set(ByVal Value As System.Drawing.RectangleF)
            ' RectangleF value equality, so only a real change in position or size sends a
            ' notification.
            If Not Me.m_bounds.Equals(Value) Then
                Me.m_bounds = Value
                Me.NotifyPropertyChanged("Bounds")
            End If
        End Set
    End Property
    Public Property RotationAngle As Single Implements IEntityWithGUI.RotationAngle
        Get
            Return Me.m_RotationAngle
        End Get
        Set(ByVal value As Single)
            ' Degrees, stored as given with no normalisation, so 370 and 10 count as different
            ' angles.
            If Me.m_RotationAngle <> value Then
                Me.m_RotationAngle = value
                Me.NotifyPropertyChanged("RotationAngle")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Private explicit implementation that maps the interface's Name onto the entity's Name.
    ''' </summary>
    Private ReadOnly Property IEntityWithGUI_Name As String Implements IEntityWithGUI.Name
        Get
            Return Me.Name
        End Get
    End Property

    ''' <summary>
    ''' Taken from the stored bounds, so updateBoundsFromGUI changes it without any notification.
    ''' </summary>
    Public ReadOnly Property TopCoordinate As Single Implements IEntityWithGUI.TopCoordinate
        Get
            Return Me.m_bounds.Top
        End Get
    End Property
    Public ReadOnly Property LeftCoordinate As Single Implements IEntityWithGUI.LeftCoordinate
        Get
            Return Me.m_bounds.Left
        End Get
    End Property
    ''' <summary>
    ''' The tooltip and the details both show the remarks text; derived classes may override either
    ''' one.
    ''' </summary>
    Public Overridable Overloads ReadOnly Property ToolTipForGUI As String Implements IEntityWithGUI.ToolTipForGUI
        Get
            Return Me.Remarks.ToString
        End Get
    End Property
    Public Overridable Overloads ReadOnly Property DetailsTextForGUI As String Implements IEntityWithGUI.DetailsTextForGUI
        Get
            Return Me.Remarks.ToString
        End Get
    End Property

#End Region

#Region "saving and loading scenarios"

#Region "write Scenario"
    ''' <summary>
    ''' adds data to the "SharedSQLInsertion" instance that is being used to save this entity (along with the other entities in the model)
    ''' Derived classes should add their properties, then call their base class
    ''' </summary>
    ''' <param name="SharedSqlInsertion">Shared SQL Insertion Instance that holds database field values for saving scenarios</param>
    ''' <remarks>When overriding, order of insertion must match field order in GetSqlInsertion Method below</remarks>
    Protected Overrides Sub WritePropertiesToSqlInsertion(SharedSqlInsertion As SqlInsertion)
        ' Needs a parent: parentEntity.Name is read here, so saving a label that has no parent
        ' throws.
        SharedSqlInsertion.ChangeValue(Me.DatabaseFieldHoldingName, Me.Name)
        SharedSqlInsertion.ChangeValue("ParentEntity", Me.parentEntity.Name)
        ' Only the family, size in points, bold and italic are saved; other style flags such as
        ' underline are lost on reload.
        SharedSqlInsertion.ChangeValue("TextFontFamilyName", Me.textFont.FontFamily.Name)
        SharedSqlInsertion.ChangeValue("TextFontSizeInPoint", Me.textFont.SizeInPoints)
        SharedSqlInsertion.ChangeValue("TextIsBold", Me.textFont.Bold)
        SharedSqlInsertion.ChangeValue("TextIsItalic", Me.textFont.Italic)

        With SharedSqlInsertion
            'location properties
            .ChangeValue("TextAlignment", Me.textHorizontalAlignment.ToString)
            .ChangeValue("TextLineAlignment", Me.textVerticalAlignment.ToString)
            ' Colors are written as HTML strings through ColorTranslator, matching the HTML color
            ' reader used on load.
            .ChangeValue("TextColorName", ColorTranslator.ToHtml(Me.textColor))
            .ChangeValue("ShapeID", Me.ShapeID)
            .ChangeValue("BaseFillColor", ColorTranslator.ToHtml(Me.BaseFillColor))
            .ChangeValue("FillTransparency", Me.fillAlphaTransparency)
            ' Stored as Top and Left; loading passes Left as X and Top as Y to the RectangleF
            ' constructor.
            .ChangeValue("BoundsTop", Me.Bounds.Top)
            .ChangeValue("BoundsLeft", Me.Bounds.Left)
            .ChangeValue("BoundsWidth", Me.Bounds.Width)
            .ChangeValue("BoundsHeight", Me.Bounds.Height)
            .ChangeValue("RotationAngle", Me.RotationAngle)
            .ChangeValue("Remarks", Me.Remarks.ToString)
            .ChangeValue("ParentContainer", IEntityWithGUIExtensions.ParentContainerName(Me))
        End With
        ' Derived fields are written after the base ones, matching GetSqlInsertion, which appends
        ' derived field definitions last.
        Me.WriteDerivedClassSpecificProperties(SharedSqlInsertion)
    End Sub

    ''' <summary>
    ''' Returns structure to save all of this Entity's data
    ''' </summary>
    ''' <param name="Database">Database currently being used to save data</param>
    ''' <returns>SQL Insertion string</returns>
    ''' <remarks>When overriding, order of structure definition must match field order in WritePropertiesToSqlInsertion Method above</remarks>
    Friend Overrides Function GetSqlInsertion(Database As FUTUREDatabase) As SqlInsertion
        ' Defines the columns and types of a GUIMapLabels row; every value starts as Nothing and
        ' is later set by field name in WritePropertiesToSqlInsertion.
        Dim newInsertion As New SqlInsertion(Database)
        newInsertion.TableName = Me.DatabaseTableName
        newInsertion.AddField("Run", Nothing, FutureDataType.ftString)
        newInsertion.AddField(Me.DatabaseFieldHoldingName, Nothing, FutureDataType.ftString)
        newInsertion.AddField("ParentEntity", Nothing, FutureDataType.ftString)
        newInsertion.AddField("TextFontFamilyName", Nothing, FutureDataType.ftString)
        newInsertion.AddField("TextFontSizeInPoint", Nothing, FutureDataType.ftdouble)
        newInsertion.AddField("TextIsBold", Nothing, FutureDataType.ftBoolean)
        newInsertion.AddField("TextIsItalic", Nothing, FutureDataType.ftBoolean)
        newInsertion.AddField("TextAlignment", Nothing, FutureDataType.ftString)
        newInsertion.AddField("TextLineAlignment", Nothing, FutureDataType.ftString)
        newInsertion.AddField("TextColorName", Nothing, FutureDataType.ftString)
        newInsertion.AddField("ShapeID", Nothing, FutureDataType.ftString)
        newInsertion.AddField("BaseFillColor", Nothing, FutureDataType.ftString)
        newInsertion.AddField("FillTransparency", Nothing, FutureDataType.ftInteger)
        newInsertion.AddField("BoundsTop", Nothing, FutureDataType.ftdouble)
        newInsertion.AddField("BoundsLeft", Nothing, FutureDataType.ftdouble)
        newInsertion.AddField("BoundsWidth", Nothing, FutureDataType.ftdouble)
        newInsertion.AddField("BoundsHeight", Nothing, FutureDataType.ftdouble)
        newInsertion.AddField("RotationAngle", Nothing, FutureDataType.ftdouble)
        newInsertion.AddField("Remarks", Nothing, FutureDataType.ftMemo)
        newInsertion.AddField("ParentContainer", Nothing, FutureDataType.ftString)
        ' Derived field definitions are added after all base fields.
        Me.AddDerivedClassSpecificPropertiesToSqlInsertion(newInsertion)
        Return newInsertion
    End Function

    ''' <summary>
    ''' must be implemented to jointly update SqlInsertStringToUse, which will be used to write to the database later
    ''' </summary>
    ''' <param name="SqlInsertStringToUse">Sql Insertion string that holds the field data before writing occurs</param>
    ''' <remarks>when overriding in derived class, call WriteDerivedClassSpecificProperties BEFORE the base class call to remain consistent with AddDerivedClassSpecificPropertiesToSqlInsertion
    ''' </remarks>
    Protected Overridable Sub WriteDerivedClassSpecificProperties(SqlInsertStringToUse As SqlInsertion)
        'does nothing in base class
    End Sub
    ''' <summary>
    ''' must be implemented to add derived class-specific field definitions to the SqlInsertStringToUse, which will be used to write to the database later
    ''' </summary>
    ''' <param name="SqlInsertStringToUse">Sql Insertion string that holds the field data before writing occurs</param>
    ''' <remarks>when overriding in derived class, call AddDerivedClassSpecificPropertiesToSqlInsertion BEFORE the base class call to remain consistent with WriteDerivedClassSpecificProperties
    ''' </remarks>
    Protected Overridable Sub AddDerivedClassSpecificPropertiesToSqlInsertion(SqlInsertStringToUse As SqlInsertion)
        'does nothing in base class
    End Sub

#End Region

#Region "read Scenario"


    ''' <summary>
    ''' Sets this entity's properties from a saved scenario
    ''' </summary>
    ''' <param name="RS">Dataset currently being read from the database</param>
    ''' <remarks>When overriding, derived class values should be updated BEFORE parent class values</remarks>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)
        'read in this Entity's properties:
        Me.Name = RemoveDBNullsFromString(RS.Fields(Me.DatabaseFieldHoldingName).Value, "")
        ' Assigning through the setter moves the label out of any current parent's list and into
        ' the found parent's list, raising the removed and added events.
        Me.parentEntity = Me.ParentModel.IEntityWithMapFoundFromName(RemoveDBNullsFromString(RS.Fields("ParentEntity").Value, ""), True)

        Dim textFontFamilyName As String = RemoveDBNullsFromString(RS.Fields("TextFontFamilyName").Value, "")
        ' A null size defaults to 8 points, and a zero or negative stored size is also forced to
        ' 8, because the Font constructor rejects sizes that are not positive.
        Dim textFontSize As Single = CSng(RemoveDBNulls(RS.Fields("TextFontSizeInPoint").Value, 8.0))
        If textFontSize <= 0 Then textFontSize = 8
        Dim textFontIsBold As Boolean = RemoveDBNullsFromBoolean(RS.Fields("TextIsBold").Value, False)
        Dim textFontIsItalic As Boolean = RemoveDBNullsFromBoolean(RS.Fields("TextIsItalic").Value, False)
        ' Bold and italic are combined as flags: when both are true the style is Bold Or Italic.
        Dim textFontStyle As FontStyle = FontStyle.Regular
        If textFontIsBold Then textFontStyle = textFontStyle Or FontStyle.Bold
        If textFontIsItalic Then textFontStyle = textFontStyle Or FontStyle.Italic
        ' This Font overload takes the size in points, which matches the saved SizeInPoints.
        Dim loadedFont As New Font(textFontFamilyName, textFontSize, textFontStyle)
        Me.textFont = loadedFont
        ' If the current font already equals the loaded one, the setter kept the old font, so the
        ' new one is disposed here to avoid leaking it.
        If Me.textFont IsNot loadedFont Then loadedFont.Dispose()

        Dim formatAlignment As StringAlignment
        ' A missing or unparseable value falls back to Center; "far" parses as Far because the
        ' parse ignores case.
        Dim tmp As String = RemoveDBNullsFromString(RS.Fields("TextAlignment").Value, "Center")
        If [Enum].TryParse(Of StringAlignment)(tmp, True, formatAlignment) Then
            Me.textHorizontalAlignment = formatAlignment
        Else
            Me.textHorizontalAlignment = StringAlignment.Center
        End If

        tmp = RemoveDBNullsFromString(RS.Fields("TextLineAlignment").Value, "Center")
        If [Enum].TryParse(Of StringAlignment)(tmp, True, formatAlignment) Then
            Me.textVerticalAlignment = formatAlignment
        Else
            Me.textVerticalAlignment = StringAlignment.Center
        End If
        ' A null value keeps the current text color.
        Me.textColor = RemoveDBNullsFromHTMLColorString(RS.Fields("TextColorName").Value, Me.textColor)

        Me.ShapeID = RemoveDBNullsFromString(RS.Fields("ShapeID").Value, "Rectangle")
        Me.BaseFillColor = RemoveDBNullsFromHTMLColorString(RS.Fields("BaseFillColor").Value, Me.BaseFillColor)
        ' A null transparency gives alpha 0, a fully transparent fill, unlike the opaque 255 set
        ' by Initialize.
        Me.fillAlphaTransparency = RemoveDBNullsFromInteger(RS.Fields("FillTransparency").Value, 0)

        Dim resizeTop As Single = CSng(RemoveDBNulls(RS.Fields("BoundsTop").Value, 0.0))
        Dim resizeLeft As Single = CSng(RemoveDBNulls(RS.Fields("BoundsLeft").Value, 0.0))
        Dim resizeWidth As Single = CSng(RemoveDBNulls(RS.Fields("BoundsWidth").Value, 0.0))
        Dim resizeHeight As Single = CSng(RemoveDBNulls(RS.Fields("BoundsHeight").Value, 0.0))
        ' RectangleF takes X, Y, width, height, so Left comes before Top here; missing values give
        ' an empty rectangle at the origin.
        Me.Bounds = New RectangleF(resizeLeft, resizeTop, resizeWidth, resizeHeight)

        Me.RotationAngle = CSng(RemoveDBNulls(RS.Fields("RotationAngle").Value, 0.0))

        ' Written to the field directly, so no change notification is raised for the container.
        Me.m_ParentContainer = Me.GetParentContainerFromName(RemoveDBNullsFromString(RS.Fields("ParentContainer").Value, ""), True)

        Me.Remarks = New StringBuilder(RemoveDBNullsFromString(RS.Fields("Remarks").Value, ""))
        ' Derived values are read only after every base value has been set.
        Me.ReadDerivedClassSpecificProperties(RS)

        ' One notification named after this method follows the per-property notifications raised
        ' by the setters above and marks a completed load.
        Me.NotifyPropertyChanged("ReadPropertiesFromRecordSet")
    End Sub
    ''' <summary>
    ''' Updates derived class properties from scenario dataset
    ''' </summary>
    ''' <param name="RS">Record Set Currently Being Read, Moved to Appropriate Record Already</param>
    ''' <remarks>Order of Fields Being Read Must Match WritePropertiesToSQL method</remarks>
    Protected Overridable Sub ReadDerivedClassSpecificProperties(RS As FutureRecordSet)
        'does nothing at this level
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Writes the fields directly and bypasses the Bounds and RotationAngle setters, so edits
    ''' coming from the GUI raise no change notifications.
    ''' </summary>
    Public Overridable Sub updateBoundsFromGUI(newBounds As System.Drawing.RectangleF, newAngleDegree As Single) Implements IEntityWithGUI.updateBoundsFromGUI
        Me.m_bounds = newBounds
        Me.m_RotationAngle = newAngleDegree
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' After this, textFont, TextStringFormat and the alignment properties refer to disposed
    ''' objects.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Me.m_Font IsNot Nothing Then Me.m_Font.Dispose()
        If Me.m_stringFormat IsNot Nothing Then Me.m_stringFormat.Dispose()
    End Sub
#End Region

End Class
