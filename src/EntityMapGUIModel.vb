Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Runtime.CompilerServices

Partial Public Class EntityMapGUI
    Inherits System.Windows.Forms.UserControl

End Class

''' <summary>
''' Class represents the GUI settings for the ControlPanelMapGUI -
''' a user control that contains a visible map
''' </summary>
''' <remarks>The GUI settings are separated into this class so that they may be serialised.</remarks>
Public Class EntityMapGUIModel

    Private m_OwningEntity As IEntityWithMapGUI
    Private ReadOnly Property OwningEntityInModel As EntityInModel
        Get
            ' The owner is handed out as an EntityInModel. The conversion fails at run time if the
            ' owner passed to the constructor is not one.
            Return m_OwningEntity
        End Get
    End Property

    Private m_IsLoadedFromOldDBFormat As Boolean = False
    Public Property IsLoadedFromOldDBFormat As Boolean
        Get
            Return m_IsLoadedFromOldDBFormat
        End Get
        Set(value As Boolean)
            m_IsLoadedFromOldDBFormat = value
        End Set
    End Property
    Private m_MapBackColor As Color
    Public Property MapBackColor As Color
        Get
            Return m_MapBackColor
        End Get
        Set(value As Color)
            ' Colours are compared by ARGB value only. For example, Color.Red and
            ' Color.FromArgb(255, 255, 0, 0) count as equal here even though Color.Equals tells
            ' them apart, so no change is notified.
            If m_MapBackColor.ToArgb <> value.ToArgb Then
                m_MapBackColor = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private m_BackgroundImage As Image    'The image loaded, which can be underlay in the map to aid in laying out its pictograms.
    Public ReadOnly Property MapBackGroundImage As Image
        Get
            Return m_BackgroundImage
        End Get
    End Property
    Private m_BackgroundImageGuid As Guid   'The key that identifies the image selected as backdrop for this entity' diagram - the reference in the DB
    Public Property BackgroundImageGuid As Guid
        Get
            Return m_BackgroundImageGuid
        End Get
        Set(value As Guid)
            ' The image is loaded before either field changes, so a failed load leaves the old
            ' image and Guid in place. The error is reported here and not rethrown, and no change
            ' is notified. The owner must already belong to a model with a database.
            If m_BackgroundImageGuid <> value Then
                Try
                    Dim Img As Image = GetImageFromDatabaseGUID(OwningEntityInModel.ParentModel.Database, value)
                    m_BackgroundImage = Img
                    m_BackgroundImageGuid = value
                    'Reset all other information when the imageKey is reset!
                    If m_BackgroundImage Is Nothing Then
                        m_BackgroundImageAngle = 0
                        m_BackgroundImageBounds = New RectangleF
                    End If
                    NotifyPropertyChanged()
                Catch ex As Exception
                    Utilities.ErrorsFromGUI(True, ex, "There was a problem loading the image. Please select a different image.", Nothing)
                End Try
            End If
        End Set
    End Property
    ''' <summary>
    ''' Finds the imageGuid in the entity;
    ''' </summary>
    ''' <param name="sourceDB">The DB with the images to be referenced.</param>
    ''' <param name="imageGUID">The GUID to be located</param>
    ''' <returns></returns>
    Private Function GetImageFromDatabaseGUID(sourceDB As FUTUREDatabase, imageGUID As Guid) As Image
        'If it is an empty Guid, there is no image.
        If imageGUID = Guid.Empty Then
            Return Nothing
        End If
        Dim foundImg As Image = sourceDB.DatabaseImageFromId(imageGUID.ToString).GetImage
        If foundImg Is Nothing Then
            Throw New ApplicationException("Image not found.")
        End If
        Return foundImg
    End Function

    Private m_IsBackgroundImageFixedAspectRatio As Boolean   'Defines whether the user's dragging an image on the map maintains the original aspect ratio.
    Property IsBackgroundImageFixedAspectRatio As Boolean
        Get
            Return m_IsBackgroundImageFixedAspectRatio
        End Get
        Set(value As Boolean)
            If m_IsBackgroundImageFixedAspectRatio <> value Then
                m_IsBackgroundImageFixedAspectRatio = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private m_MapBounds As RectangleF       'The bounds of the map diagram control that displays the entities and their relations
    Public ReadOnly Property MapBounds As RectangleF
        Get
            Return m_MapBounds
        End Get
    End Property
    Private m_BackgroundImageBounds As RectangleF    'The bounds of the image to be used as backdrop on the map diagram control
    Public ReadOnly Property BackgroundImageBounds As RectangleF
        Get
            Return m_BackgroundImageBounds
        End Get
    End Property
    Private m_BackgroundImageAngle As Single    'The angle that the backgroundimage has been turned at/to.
    Public ReadOnly Property BackgroundImageAngle As Single
        Get
            Return m_BackgroundImageAngle
        End Get
    End Property

    Private m_StraightLines As Boolean     'Defines if the Map uses straight or "bent" links
    Property MapUsesStraightLines As Boolean
        Get
            Return m_StraightLines
        End Get
        Set(value As Boolean)
            If m_StraightLines <> value Then
                m_StraightLines = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private m_QuickViews As New List(Of QuickView)  'The QuickViews, having a common base
    ReadOnly Property QuickViews As List(Of QuickView)
        Get
            Return m_QuickViews
        End Get
    End Property

    Private m_MapLabels As New List(Of MapLabel)    'The MapLabels, having a common base
    Public ReadOnly Property MapLabels As List(Of MapLabel)
        Get
            Return m_MapLabels
        End Get
    End Property
    Private m_MapContainerLabels As New List(Of MapContainerLabel) 'The MapContainerlabels, having a common base
    Public ReadOnly Property MapContainerLabels As List(Of MapContainerLabel)
        Get
            Return m_MapContainerLabels
        End Get
    End Property

    Private m_ActiveEntity As EntityInModel
    Public Property ActiveEntityInModel As EntityInModel
        Get
            Return m_ActiveEntity
        End Get
        Set(value As EntityInModel)
            m_ActiveEntity = value
        End Set
    End Property

    ''' <summary>
    ''' Retrieves and saves the old GUI information stored in the RunSummary table
    ''' </summary>
    ''' <param name="RS"></param>
    Friend Sub DEPRECATED_ReadReservoirMapPropertiesFromRUNSRecordSet(RS As FutureRecordSet)
        'The map consists of the graphics AND in case of a gas reservoir THE RESERVOIR AREA FROM THE GAS RUNSUMMARY TABLE
        If OwningEntityInModel.GetType Is GetType(ReservoirsContainer) Then
            ' A NULL colour falls back to this fixed OLE value.
            Dim reservoirColour As Integer = Utilities.RemoveDBNullsFromInteger(RS.Fields("Colour").Value, 8438015)
            MapBackColor = System.Drawing.ColorTranslator.FromOle(reservoirColour)
        End If
    End Sub
    ''' <summary>
    ''' Retrieves and saves the GUI information stored in the DB, fields colour and backcolour.
    ''' </summary>
    ''' <param name="RS">The set corresponding to the current EntityInModel.</param>
    Friend Sub ReadMapPropertiesFromRecordSet(RS As FutureRecordSet)
        'MAP PROPERTIES
        Dim BackgroundColourHTML As String = Utilities.RemoveDBNullsFromString(RS.Fields("BackColorHTML").Value)
        'This needs to be attempted cheaper; every lookup is heavier on DB load.
        If Not String.IsNullOrEmpty(BackgroundColourHTML) Then
            MapBackColor = System.Drawing.ColorTranslator.FromHtml(BackgroundColourHTML)
        Else
            'Check the backcolorname;
            Dim BackgroundColourName As Color = Color.FromName(Utilities.RemoveDBNullsFromString(RS.Fields("BackColorName").Value))
            'was the name found to be a known color?
            If BackgroundColourName.IsKnownColor Then
                'yes!
                MapBackColor = BackgroundColourName
            Else
                'wasn't, have to do the olecolor thing.
                Dim BackgroundColour As Integer = Utilities.RemoveDBNullsFromInteger(RS.Fields("BackColour").Value, 8438015)
                MapBackColor = System.Drawing.ColorTranslator.FromOle(BackgroundColour)
            End If
        End If
        ' A NULL here means straight lines, although a new model starts with bent lines.
        MapUsesStraightLines = Utilities.RemoveDBNullsFromBoolean(RS.Fields("StraightLines").Value, True)

        'Now the background image
        'Easy part: if NULL then no image is set for this entity and its diagram.
        BackgroundImageGuid = Guid.Parse(Utilities.RemoveDBNullsFromString(RS.Fields("BackgroundImageGuid").Value, Guid.Empty.ToString))
        IsBackgroundImageFixedAspectRatio = Utilities.RemoveDBNullsFromBoolean(RS.Fields("IsImageFixedAspectRatio").Value, True)

        Dim ImageWidth As Single = Utilities.RemoveDBNulls(RS.Fields("BackgroundImageWidth").Value, 0)
        ' A width of 0 or less means no stored bounds, and the height is not checked. The angle
        ' below is read either way.
        If ImageWidth > 0 Then
            Dim ImageTop As Single = Utilities.RemoveDBNulls(RS.Fields("BackgroundImageTop").Value, 0)
            Dim ImageLeft As Single = Utilities.RemoveDBNulls(RS.Fields("BackgroundImageLeft").Value, 0)
            Dim ImageHeight As Single = Utilities.RemoveDBNulls(RS.Fields("BackgroundImageHeight").Value, 0)
            m_BackgroundImageBounds = New RectangleF(ImageLeft, ImageTop, ImageWidth, ImageHeight)
        Else
            m_BackgroundImageBounds = New RectangleF
        End If
        m_BackgroundImageAngle = Utilities.RemoveDBNulls(RS.Fields("BackgroundImageAngle").Value, 0)

        'Map size and location, needed for relatively positioning objects on the map.
        Dim MapWidth As Single = Utilities.RemoveDBNulls(RS.Fields("MapWidth").Value, 0)

        ' A positive width marks the newer format. Otherwise the bounds stay empty and the
        ' old-format flag is set.
        If MapWidth > 0 Then
            Dim MapTop As Single = Utilities.RemoveDBNulls(RS.Fields("MapTop").Value, 0)
            Dim MapLeft As Single = Utilities.RemoveDBNulls(RS.Fields("MapLeft").Value, 0)
            Dim MapHeight As Single = Utilities.RemoveDBNulls(RS.Fields("MapHeight").Value, 0)
            m_MapBounds = New RectangleF(MapLeft, MapTop, MapWidth, MapHeight)
            IsLoadedFromOldDBFormat = False
        Else
            'subsequent access by DiagramUtilities.GetDefaultMapBounds
            m_MapBounds = New RectangleF
            IsLoadedFromOldDBFormat = True
        End If

        'QuickViews
        DeleteQuickViews()
        ReadQuickViewsFromXml(Utilities.RemoveDBNullsFromString(RS.Fields("QuickViews").Value))

    End Sub

    ''' <summary>
    ''' Reads the labels and containers that are written at run level
    ''' </summary>
    ''' <param name="RunID">The current runID</param>
    ''' <param name="DatabaseToRead">The database to read from.</param>
    ''' <param name="areLabelsAndContainersAlreadyPresent">Optional flag to denote that we will find containers by name instead of creating a new one. </param>
    ''' <returns>Count of the number of objects that were not added correctly.</returns>
    ''' <remarks></remarks>
    Friend Function ReadLabelsAndContainersFromDatabase(RunID As String, DatabaseToRead As FUTUREDatabase, areLabelsAndContainersAlreadyPresent As Boolean) As Integer
        ' Each row that fails is counted and reported without stopping the rest. The caller gets
        ' the total.
        Dim ErrorCount As Integer = 0
        'Heavy kludgy but it appears that SQLite has a loading error during a 2nd parameterisedloaded recordset.
        Dim SqlStr As String = String.Format("SELECT * FROM GUIMapContainerLabels WHERE  Run = '{0}' AND ParentEntity = '{1}' ORDER BY NestLevel", Replace(RunID, "'", "''"), Replace(OwningEntityInModel.Name, "'", "''"))
        Dim RecordToLoad As FutureRecordSet = DatabaseToRead.OpenReadOnlyRecordSet(SqlStr)
        'If no records are present, then we're done.
        If Not RecordToLoad.EOF Then
            RecordToLoad.MoveFirst()
            'Load all rows
            Do While Not RecordToLoad.EOF
                Try
                    'extract the name of the entity mapLabelContainer
                    Dim LabelText As String = RecordToLoad.Fields("MapContainerLabel").Value
                    'New MapContainerLabel adds itself to the owning entity (here) MapContainerLabels collection, if parent is set.
                    'the container and label have an identical name in the current model, should we reload?
                    Dim NewContainerLabel As MapContainerLabel
                    ' Existing items are looked up by name in the parent model, not just in this
                    ' map. A new one is created only when none is found.
                    If areLabelsAndContainersAlreadyPresent Then
                        'Yes, get the label from the model and use that. At this point the guipictograms should all be loaded.
                        NewContainerLabel = OwningEntityInModel.ParentModel.MapContainerFoundFromName(LabelText, False)
                        If NewContainerLabel Is Nothing Then
                            'Nothing found, add a new container.
                            NewContainerLabel = New MapContainerLabel(m_OwningEntity, LabelText, Nothing)
                        End If
                    Else
                        'No, just create a new label.
                        NewContainerLabel = New MapContainerLabel(m_OwningEntity, LabelText, Nothing)
                    End If
                    'Load all extra info for the containerLabel
                    NewContainerLabel.ReadPropertiesFromRecordSet(RecordToLoad)
                Catch ex As Exception
                    ErrorCount += 1
                    Utilities.ErrorsFromGUI(False, ex, "", Nothing)
                End Try
                ' This is outside the Try, so a row that fails still advances the cursor;
                ' otherwise the loop would never end.
                RecordToLoad.MoveNext()
            Loop
        End If
        ' The record set is closed before the variable is reused for the second query.
        RecordToLoad.Close()
        'Most things are written at RUN level
        'Heavy kludgy but it appears that SQLite has a loading error during a 2nd parameterisedloaded recordset.
        SqlStr = String.Format("SELECT * FROM GUIMapLabels WHERE  Run = '{0}' AND ParentEntity = '{1}' ORDER BY MapLabel", Replace(RunID, "'", "''"), Replace(OwningEntityInModel.Name, "'", "''"))
        RecordToLoad = DatabaseToRead.OpenReadOnlyRecordSet(SqlStr)
        'If no records are present, then we're done.
        If Not RecordToLoad.EOF Then
            RecordToLoad.MoveFirst()
            'Load all rows
            Do While Not RecordToLoad.EOF
                Try
                    'extract the name of the MapLabel
                    Dim LabelText As String = RecordToLoad.Fields("MapLabel").Value
                    'Create the label. 
                    Dim NewNodeLabel As MapLabel
                    If areLabelsAndContainersAlreadyPresent Then
                        'Yes, get the label from the model and use that. At this point the guipictograms should all be loaded.
                        NewNodeLabel = OwningEntityInModel.ParentModel.MapLabelFoundFromName(LabelText, False)
                        If NewNodeLabel Is Nothing Then
                            'Nothing found, add a new label.
                            NewNodeLabel = New MapLabel(m_OwningEntity, LabelText, Nothing)
                        End If
                    Else
                        'No, just create a new label.
                        NewNodeLabel = New MapLabel(m_OwningEntity, LabelText, Nothing)
                    End If
                    'Load all extra info for the label
                    NewNodeLabel.ReadPropertiesFromRecordSet(RecordToLoad)
                Catch ex As Exception
                    ErrorCount += 1
                    Utilities.ErrorsFromGUI(False, ex, "", Nothing)
                End Try
                RecordToLoad.MoveNext()
            Loop
        End If
        RecordToLoad.Close()
        Return ErrorCount
    End Function

    Friend Sub WriteMapPropertiesToSqlInsertion(SharedSqlInsertion As SqlInsertion)
        'MAP PROPERTIES
        SharedSqlInsertion.ChangeValue("BackColorHTML", System.Drawing.ColorTranslator.ToHtml(Me.MapBackColor))
        SharedSqlInsertion.ChangeValue("StraightLines", MapUsesStraightLines)

        SharedSqlInsertion.ChangeValue("BackgroundImageGuid", Me.BackgroundImageGuid.ToString)
        SharedSqlInsertion.ChangeValue("IsImageFixedAspectRatio", IsBackgroundImageFixedAspectRatio)
        SharedSqlInsertion.ChangeValue("BackgroundImageTop", m_BackgroundImageBounds.Top)
        SharedSqlInsertion.ChangeValue("BackgroundImageLeft", m_BackgroundImageBounds.Left)
        SharedSqlInsertion.ChangeValue("BackgroundImageWidth", m_BackgroundImageBounds.Width)
        SharedSqlInsertion.ChangeValue("BackgroundImageHeight", m_BackgroundImageBounds.Height)
        SharedSqlInsertion.ChangeValue("BackgroundImageAngle", m_BackgroundImageAngle)

        ' Empty bounds are written as zeros. A width of 0 reads back as no stored bounds and sets
        ' IsLoadedFromOldDBFormat again.
        SharedSqlInsertion.ChangeValue("MapTop", m_MapBounds.Top)
        SharedSqlInsertion.ChangeValue("MapLeft", m_MapBounds.Left)
        SharedSqlInsertion.ChangeValue("MapWidth", m_MapBounds.Width)
        SharedSqlInsertion.ChangeValue("MapHeight", m_MapBounds.Height)

        'QuickViews
        SharedSqlInsertion.ChangeValue("QuickViews", WriteQuickViewsToXml)
    End Sub

    ''' <summary>
    ''' These field names and types must match the names passed to ChangeValue in
    ''' WriteMapPropertiesToSqlInsertion.
    ''' </summary>
    Friend Shared Sub GetMapPropertiesForSQLInsertion(ByRef SQLInsertStringToUse As SqlInsertion)
        'MAP PROPERTIES
        With SQLInsertStringToUse
            .AddField("BackColorHTML", Nothing, FutureDataType.ftString)
            .AddField("StraightLines", Nothing, FutureDataType.ftBoolean)

            .AddField("BackgroundImageGuid", Nothing, FutureDataType.ftString)
            .AddField("IsImageFixedAspectRatio", Nothing, FutureDataType.ftBoolean)
            .AddField("BackgroundImageTop", Nothing, FutureDataType.ftdouble)
            .AddField("BackgroundImageLeft", Nothing, FutureDataType.ftdouble)
            .AddField("BackgroundImageWidth", Nothing, FutureDataType.ftdouble)
            .AddField("BackgroundImageHeight", Nothing, FutureDataType.ftdouble)
            .AddField("BackgroundImageAngle", Nothing, FutureDataType.ftdouble)

            .AddField("MapTop", Nothing, FutureDataType.ftdouble)
            .AddField("MapLeft", Nothing, FutureDataType.ftdouble)
            .AddField("MapWidth", Nothing, FutureDataType.ftdouble)
            .AddField("MapHeight", Nothing, FutureDataType.ftdouble)

            'QuickViews
            .AddField("QuickViews", Nothing, FutureDataType.ftMemo)

        End With
    End Sub


    Friend Sub WriteLabelsAndContainersToDatabase(Database As FUTUREDatabase, RunID As String)
        For Each EntityLabel As MapLabel In MapLabels
            EntityLabel.WritePropertiesToDatabase(Database, RunID)
        Next
        For Each EntityContainerLabel As MapContainerLabel In MapContainerLabels
            EntityContainerLabel.WritePropertiesToDatabase(Database, RunID)
        Next
    End Sub

    Friend Function WriteQuickViewsToXml() As String
        Dim s As New StringBuilder
        ' The XmlWriter writes into a StringBuilder, so the declaration names utf-16. The MapName
        ' attribute is not read back by ReadQuickViewsFromXml. With no quick views, an empty root
        ' element is still written.
        Using xw As XmlWriter = XmlWriter.Create(s)
            xw.WriteStartDocument()
            xw.WriteStartElement("QuickViews")
            xw.WriteAttributeString("MapName", OwningEntityInModel.Name)
            For Each QuickView As QuickView In Me.QuickViews
                QuickView.WriteToXML(xw)
            Next
            xw.WriteEndElement()
            xw.WriteEndDocument()
            ' The writer must be flushed before the builder is read; Close does that inside the
            ' Using.
            xw.Close()
        End Using
        Return s.ToString
    End Function

    Private Sub ReadQuickViewsFromXml(XmlString As String)
        ' A NULL or blank field means no quick views.
        If String.IsNullOrWhiteSpace(XmlString) Then
            Exit Sub
        End If
        Using mytextreader As New StringReader(XmlString)
            Using xmlreader As XmlReader = XmlReader.Create(mytextreader)
                'Find the first QuickView element.
                If xmlreader.ReadToDescendant("QuickView") Then
                    Do
                        'Einmal am anfang eines Elements stehend, ein zweiter (nicht ganz offensichtlicher) automatischer aufruf von ReadFromXml der mir das gleich artige
                        'Subelement auf die gleiche art einliest
                        Dim NewQuickView As New QuickView(m_OwningEntity, "New QuickView")
                        'Neues Subtree aufmachen
                        Using xmlSubReaderQuickView As XmlReader = xmlreader.ReadSubtree()
                            'Und einlesen.
                            NewQuickView.ReadFromXML(xmlSubReaderQuickView)
                        End Using
                    Loop While xmlreader.ReadToNextSibling("QuickView")
                End If
            End Using
        End Using
    End Sub


    Private Sub DeleteQuickViews()
        ' The loop runs over a copy of the list, so it is unaffected if Delete changes the list.
        For Each Quickview As QuickView In Me.QuickViews.GetRange(0, Me.QuickViews.Count)
            Quickview.Delete()
        Next
    End Sub
    Private Sub DeleteLabels()
        For Each EntityLabel As MapLabel In Me.MapLabels.GetRange(0, Me.MapLabels.Count)
            EntityLabel.Delete(Nothing)
        Next
    End Sub
    Private Sub DeleteContainers()
        For Each EntityContainerLabel As MapContainerLabel In Me.MapContainerLabels.GetRange(0, Me.MapContainerLabels.Count)
            EntityContainerLabel.Delete(Nothing)
        Next
    End Sub


    Private Sub NotifyPropertyChanged(<CallerMemberName()> Optional ByVal propertyName As String = "")
        Me.OwningEntityInModel.NotifyPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Children are deleted while the lists still exist. Afterwards the lists are Nothing, so this
    ''' object must not be used or deleted again.
    ''' </summary>
    Public Sub Delete()
        DeleteLabels()
        DeleteContainers()
        DeleteQuickViews()

        m_OwningEntity = Nothing
        ' Assigning Nothing gives Color.Empty and Guid.Empty for these value types.
        m_MapBackColor = Nothing
        m_BackgroundImage = Nothing
        m_BackgroundImageGuid = Nothing
        m_QuickViews = Nothing
        m_MapLabels = Nothing
        m_MapContainerLabels = Nothing
        m_ActiveEntity = Nothing
    End Sub

    ''' <summary>
    ''' Fields are set directly, so no change is notified and no image is loaded. Bounds start empty
    ''' and the Guid starts as Guid.Empty.
    ''' </summary>
    Public Sub New(owningEntity As IEntityWithMapGUI)
        m_OwningEntity = owningEntity
        m_MapBackColor = DiagramUtilities.MAP_DEFAULTBACKCOLOR
        m_IsBackgroundImageFixedAspectRatio = True
        m_StraightLines = False
    End Sub

    Public Sub CopySettingsTo(AnotherMap As EntityMapGUIModel)
        AnotherMap.MapBackColor = Me.MapBackColor
        AnotherMap.MapUsesStraightLines = Me.MapUsesStraightLines
        AnotherMap.BackgroundImageGuid = Me.BackgroundImageGuid
        ' Bounds are copied after the Guid because the Guid setter clears them when the target
        ' gets no image. The properties go through the setters, so the target's owner is notified
        ' and the image is loaded from the target's own database. Quick views, labels and
        ' containers are not copied.
        AnotherMap.UpdateBackgroundImageBounds(Me.BackgroundImageBounds, Me.BackgroundImageAngle)
        AnotherMap.IsBackgroundImageFixedAspectRatio = Me.IsBackgroundImageFixedAspectRatio
        AnotherMap.UpdateMapBounds(Me.MapBounds)
    End Sub

    Public Function MapContainerFoundFromName(NameOfEntity As String, Optional RaiseExceptionIfNothing As Boolean = False) As MapContainerLabel
        ' The name is trimmed and then matched exactly and case-sensitively. The first match wins.
        NameOfEntity = Trim(NameOfEntity)
        Dim ReturnValue As MapContainerLabel = Me.MapContainerLabels.Find(Function(x) x.Name = NameOfEntity)
        If ReturnValue Is Nothing Then
            If RaiseExceptionIfNothing Then
                Throw New ApplicationException(String.Format("Unable to find MapContainerLabel '{0}'.", NameOfEntity))
            End If
        End If
        Return ReturnValue
    End Function

    Public Function MapLabelFoundFromName(NameOfEntity As String, Optional RaiseExceptionIfNothing As Boolean = False) As MapLabel
        NameOfEntity = Trim(NameOfEntity)
        Dim ReturnValue As MapLabel = Me.MapLabels.Find(Function(x) x.Name = NameOfEntity)
        If ReturnValue Is Nothing Then
            If RaiseExceptionIfNothing Then
                Throw New ApplicationException(String.Format("Unable to find MapContainerLabel '{0}'.", NameOfEntity))
            End If
        End If
        Return ReturnValue
    End Function


    ''' <summary>
    ''' The angle is in degrees. Neither this nor UpdateMapBounds raises a change notification.
    ''' </summary>
    Public Sub UpdateBackgroundImageBounds(newBounds As RectangleF, newAngleDegree As Single)
        m_BackgroundImageBounds = newBounds
        m_BackgroundImageAngle = newAngleDegree
    End Sub

    Public Sub UpdateMapBounds(newBounds As RectangleF)
        m_MapBounds = newBounds
    End Sub


End Class
