' A Windows Forms view that shows a ReservoirsContainer through an embedded EntityMapGUI and
' forwards selection, the active entity, refresh suspension and the context menu to that map. The
' full constructor runs designer setup and view setup, then checks that a container was given and
' that it belongs to the host control's model, and only then binds the map to the container and
' adds a sub-map. When the menu opens, the view turns off the branch-display item. On disposal it
' drops its reference to the container.
Partial Friend Class ReservoirsMap
    Inherits ModelViewControl
    Implements IModelViewMap

    Private m_ReservoirsContainer As ReservoirsContainer

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal hostModelGUI As ModelMainGUIControl, ByVal xReservoirsContainer As ReservoirsContainer)
        Me.New()
        ' View setup runs before the checks below, so it has already happened when either check
        ' throws.
        InitializeViewControl(hostModelGUI, 1045)
        If xReservoirsContainer Is Nothing Then Throw New FUTUREException("Attempted to create Reservoir GUI with no data model.")
        ' IsNot compares references, so the container must belong to the very Model instance that
        ' the host control shows.
        If hostModelGUI.ModelRepresented IsNot xReservoirsContainer.ParentModel Then Throw New FUTUREException("Host Model control does not match reservoir data model.")
        m_ReservoirsContainer = xReservoirsContainer
        ' The map is bound only after both checks pass.
        m_MapGUI.Initialize(xReservoirsContainer)
        mapGUI.AddSubMap(Nothing)
    End Sub

    Public ReadOnly Property EntityRepresented As IEntityWithMapGUI Implements IModelViewMap.EntityRepresented
        Get
            Return mapGUI.EntityRepresented
        End Get
    End Property

    Public ReadOnly Property mapGUI As EntityMapGUI Implements IModelViewMap.mapGUI
        Get
            Return m_MapGUI
        End Get
    End Property

    Friend Overrides ReadOnly Property GetSelectedEntities As List(Of EntityInModel)
        Get
            Return mapGUI.GetSelectedEntitiesInModel(False)
        End Get
    End Property

    Friend Overrides Property ActiveEntity As EntityInModel
        Get
            ' CType throws if the active primary entity is not an EntityInModel; Nothing passes
            ' through unchanged.
            Return CType(mapGUI.ActivePrimaryEntityOnMap, EntityInModel)
        End Get
        Set(value As EntityInModel)
            ' An entity that does not implement IEntityWithPrimaryDiagram becomes Nothing here
            ' instead of causing an exception.
            Dim newValue As IEntityWithPrimaryDiagram = TryCast(value, IEntityWithPrimaryDiagram)
            mapGUI.ActivePrimaryEntityOnMap = newValue
        End Set
    End Property

    ''' <summary>
    ''' Tells the map to suspend redraws and updates to increase speed when updating it. (pass in value)
    ''' </summary>
    ''' <param name="newValue"></param>
    ''' <remarks></remarks>
    Friend Overrides Sub UpdateGUIRefreshState(ByVal newValue As Boolean)
        ' True suspends redraws and False resumes them.
        mapGUI.SuspendRefresh = newValue
    End Sub


    Friend Overrides ReadOnly Property ViewSpecificContextMenu As ContextMenuStrip
        Get
            Return mapGUI.MapItemsContextMenuStrip

        End Get
    End Property

    Friend Overrides Sub ViewSpecificContextMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ' On every opening, this view disables and unchecks the branch-display item, and any
            ' error is reported through ErrorsFromGUI instead of propagating.
            mapGUI.DisplayBranchSeparatelyToolStripMenuItem.Enabled = False
            mapGUI.DisplayBranchSeparatelyToolStripMenuItem.Checked = False
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ReservoirsMap_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Releases the container reference once the control is disposed.
        If Not m_ReservoirsContainer Is Nothing Then
            m_ReservoirsContainer = Nothing
        End If
    End Sub
End Class
