''' <summary>
''' A named, stored view (zoomed rectangle) of an entity's map, shown as a button on the map's
''' toolbar. The views of a map are kept in its MapModel.QuickViews, in button order, and saved as
''' XML with the map.
''' </summary>
Public Class QuickView
    Implements IEntityWithGUI

    ''' <summary>
    ''' Delete sets this to Nothing, and NotifyChanged and Delete test it, so a deleted view raises
    ''' no more events.
    ''' </summary>
    Private m_parentEntity As IEntityWithMapGUI
    Private m_Name As String
    Private m_ViewPort As RectangleF

    ''' <summary>
    ''' Appends the new view to the map's views and announces it to the model.
    ''' </summary>
    Public Sub New(ByVal OwningEntity As IEntityWithMapGUI, ByVal NameOfView As String)
        ' The fields are set before the view is appended, so handlers of the added event see its
        ' name. A new view always goes last, so its Index is the old count.
        m_parentEntity = OwningEntity
        m_Name = NameOfView
        OwningEntity.MapModel.QuickViews.Add(Me)
        OwningEntity.ParentModel.RaiseEntityAdded(New FutureEventArgs(Me))
    End Sub

    Public ReadOnly Property parentEntity As IEntityWithMapGUI Implements IEntityWithGUI.parentEntity
        Get
            Return m_parentEntity
        End Get
    End Property

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            ' The Name setter announces its change, but the ViewPort setter below raises no event.
            m_Name = value
            NotifyChanged("Name")
        End Set
    End Property

    Private ReadOnly Property IEntityWithGUI_Name As String Implements IEntityWithGUI.Name
        Get
            Return m_Name
        End Get
    End Property

    Public Property ViewPort As RectangleF
        Get
            Return m_ViewPort
        End Get
        Set(ByVal value As RectangleF)
            m_ViewPort = value
        End Set
    End Property

    ''' <summary>
    ''' Position among the map's views; setting it moves the view, kept within the list.
    ''' </summary>
    Public Property Index As Integer
        Get
            ' Position is not stored; it is looked up in the shared list each time.
            Return m_parentEntity.MapModel.QuickViews.IndexOf(Me)
        End Get
        Set(ByVal value As Integer)
            With m_parentEntity.MapModel.QuickViews
                ' The value is clamped to the list: with three views, 7 becomes 2 and -1 becomes
                ' 0. Moving view A of A,B,C to 2 removes it to leave B,C and inserts it at 2 to
                ' give B,C,A. Inserting at the old last index stays valid after the removal, and
                ' an unchanged position raises no event.
                value = Math.Max(0, Math.Min(.Count - 1, value))
                If value = .IndexOf(Me) Then Exit Property
                .Remove(Me)
                .Insert(value, Me)
            End With
            NotifyChanged("Index")
        End Set
    End Property

    Private Sub NotifyChanged(ByVal PropertyName As String)
        ' Once Delete has cleared the parent, changes are dropped silently.
        If m_parentEntity IsNot Nothing Then m_parentEntity.ParentModel.RaiseEntityChanged(New FutureEventArgs(Me, PropertyName))
    End Sub

    Public Sub Delete()
        ' Clearing the parent last makes a second call do nothing.
        If m_parentEntity Is Nothing Then Exit Sub
        m_parentEntity.MapModel.QuickViews.Remove(Me)
        m_parentEntity.ParentModel.RaiseEntityRemoved(New FutureEventArgs(Me))
        m_parentEntity = Nothing
    End Sub

#Region " XML "
    Friend Sub WriteToXML(ByVal Writer As Xml.XmlWriter)
        ' Writing in the invariant culture with the "R" round-trip format lets ReadFromXML parse
        ' the exact same Single values, whatever the locale's decimal separator.
        Dim Invariant = Globalization.CultureInfo.InvariantCulture
        Writer.WriteStartElement("QuickView")
        Writer.WriteAttributeString("Name", m_Name)
        Writer.WriteAttributeString("X", m_ViewPort.X.ToString("R", Invariant))
        Writer.WriteAttributeString("Y", m_ViewPort.Y.ToString("R", Invariant))
        Writer.WriteAttributeString("Width", m_ViewPort.Width.ToString("R", Invariant))
        Writer.WriteAttributeString("Height", m_ViewPort.Height.ToString("R", Invariant))
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads the attributes of the QuickView element the reader is on (or reaches first).
    ''' </summary>
    Friend Sub ReadFromXML(ByVal Reader As Xml.XmlReader)
        ' A fresh reader is advanced to its first node; if that is not an element, the reader
        ' skips forward to the next QuickView element.
        If Reader.ReadState = Xml.ReadState.Initial Then Reader.Read()
        If Reader.NodeType <> Xml.XmlNodeType.Element Then Reader.ReadToFollowing("QuickView")
        Dim Invariant = Globalization.CultureInfo.InvariantCulture
        Dim ValueOf = Function(AttributeName As String) As Single
                          Dim Text As String = Reader.GetAttribute(AttributeName)
                          ' A missing coordinate attribute reads as 0.
                          Return If(Text Is Nothing, 0.0F, Single.Parse(Text, Invariant))
                      End Function
        ' A missing Name attribute keeps the current name.
        m_Name = If(Reader.GetAttribute("Name"), m_Name)
        m_ViewPort = New RectangleF(ValueOf("X"), ValueOf("Y"), ValueOf("Width"), ValueOf("Height"))
        NotifyChanged("Name")
    End Sub
#End Region

#Region " IEntityWithGUI "
    Public ReadOnly Property LeftCoordinate As Single Implements IEntityWithGUI.LeftCoordinate
        Get
            Return m_ViewPort.Left
        End Get
    End Property

    Public ReadOnly Property TopCoordinate As Single Implements IEntityWithGUI.TopCoordinate
        Get
            Return m_ViewPort.Top
        End Get
    End Property

    Public ReadOnly Property ParentContainer As MapContainerLabel Implements IEntityWithGUI.ParentContainer
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ToolTipForGUI As String Implements IEntityWithGUI.ToolTipForGUI
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property DetailsTextForGUI As String Implements IEntityWithGUI.DetailsTextForGUI
        Get
            Return m_Name
        End Get
    End Property

    ''' <summary>
    ''' Views never rotate: the getter returns 0 and the setter, like updateBoundsFromGUI, ignores
    ''' any angle.
    ''' </summary>
    Public Property RotationAngle As Single Implements IEntityWithGUI.RotationAngle
        Get
            Return 0
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    Public Sub updateBoundsFromGUI(ByVal newBounds As RectangleF, ByVal newAngleDegree As Single) Implements IEntityWithGUI.updateBoundsFromGUI
        ViewPort = newBounds
    End Sub

    ''' <summary>
    ''' Views belong to no container (ParentContainer is Nothing), so a container set from the map
    ''' is ignored.
    ''' </summary>
    Public Sub updateContainerFromGUI(ByVal newContainer As MapContainerLabel) Implements IEntityWithGUI.updateContainerFromGUI
    End Sub
#End Region

End Class
