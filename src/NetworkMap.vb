' Form-designer view that shows one Network on an entity map. The constructor checks that the
' network belongs to the host control's model, then binds the map GUI to it and adds a sub-map.
' The overrides pass selection, the active entity, refresh suspension and the context menu through
' to that map GUI.
Imports System.ComponentModel

Partial Class NetworkMap
    Implements IModelViewMap

    Private m_Network As Network


    Public Sub New()
        'This call is required by the Windows Form Designer.
        Call InitializeComponent()
    End Sub

    Public Sub New(hostModelGUI As ModelMainGUIControl, FUTURENetwork As Network)
        Call Me.New()
        InitializeViewControl(hostModelGUI, 1037)
        If FUTURENetwork Is Nothing Then Throw New FUTUREException("Attempted to create Network Map with no Network model.")
        ' Rejects a network from a different model than the one the host control represents.
        If hostModelGUI.ModelRepresented IsNot FUTURENetwork.ParentModel Then Throw New FUTUREException("Host Model control does not match Network model.")
        m_Network = FUTURENetwork
        m_MapGUI.Initialize(FUTURENetwork)

        Call mapGUI.AddSubMap(Nothing)
    End Sub

    Public ReadOnly Property NetworkRepresented As Network
        Get
            Return m_Network
        End Get
    End Property

    Public ReadOnly Property EntityRepresented As IEntityWithMapGUI Implements IModelViewMap.EntityRepresented
        Get
            Return mapGUI.EntityRepresented
        End Get
    End Property

    Public ReadOnly Property mapGUI() As EntityMapGUI Implements IModelViewMap.mapGUI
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
            Return mapGUI.ActivePrimaryEntityOnMap
        End Get
        Set(value As EntityInModel)
            ' Values that are not primary-diagram entities are passed to the map as Nothing.
            Dim Entity_With_Primary_Diagram As IEntityWithPrimaryDiagram = TryCast(value, IEntityWithPrimaryDiagram)
            mapGUI.ActivePrimaryEntityOnMap = Entity_With_Primary_Diagram
        End Set
    End Property

    Friend Overrides Sub UpdateGUIRefreshState(newValue As Boolean)
        mapGUI.SuspendRefresh = newValue
    End Sub

    Friend Overrides ReadOnly Property ViewSpecificContextMenu As ContextMenuStrip
        Get
            Return mapGUI.MapItemsContextMenuStrip
        End Get
    End Property

    Friend Overrides Sub ViewSpecificContextMenu_Opening(sender As Object, e As CancelEventArgs)
        ' Display-branch-separately is always disabled and unchecked on network maps. Any failure
        ' goes to the GUI error handler instead of escaping the menu-opening event.
        Try
            mapGUI.DisplayBranchSeparatelyToolStripMenuItem.Enabled = False
            mapGUI.DisplayBranchSeparatelyToolStripMenuItem.Checked = False
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub NetworkMap_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Drops the reference to the network when the control is disposed.
        If m_Network IsNot Nothing Then m_Network = Nothing
    End Sub

End Class
