' Shows one Model in a dockable window as a set of tabs: an Approval Manager table, a Work
' Sequences view, and map tabs for the model's reservoirs container and networks. The model's
' entity added, removed and changed events, plus the main form's ModelChanged event, drive adding,
' removing, renaming and re-iconing of map tabs. While IsGUIRefreshSuspended is True, map-tab
' removals are queued, and clearing the flag reconciles the maps and drains that queue. Selection
' commands (delete, cut, copy, paste, paste format, charts, export) ask the view on the selected
' tab for its selected or active entities and use the main form's shared clipboard list and
' cut/copy status. Changes to the model are grouped in a UserEdit submitted for undo, after which
' the model is marked unsaved and a user-action-completed event is raised.
Imports FutureUtilities.ListUtility
Imports Syncfusion.Windows.Forms.Tools

Public Class ModelMainGUIControl : Inherits FutureGUIDockableControl


#Region "Initializations"

    ''' <summary>
    ''' Declared WithEvents so the subs below with Handles m_model.X are attached whenever this
    ''' field is assigned and detached when it is set to Nothing in the Disposed handler.
    ''' </summary>
    Private WithEvents m_model As Model
    Private m_MACTable As MACTableForm
    Private m_WorkSequencesView As workSequenceViewControl
    ''' <summary>
    ''' Backing field for IsGUIRefreshSuspended. While True, RemoveModelViewControl(entity) only
    ''' queues the entity in m_EntityMapsForRemoval instead of removing its tab.
    ''' </summary>
    Private m_IsGUIRefreshSuspended As Boolean = False
    ''' <summary>
    ''' Entities whose map tabs were asked to be removed while refresh was suspended.
    ''' InitializeOrRefreshMaps removes their tabs and clears the list once the flag is False.
    ''' </summary>
    Private m_EntityMapsForRemoval As New List(Of IEntityWithMapGUI)


    ''' <summary>
    ''' Builds only the designer components and sets no model, so ModelRepresented stays Nothing
    ''' until the other constructor runs Initialize.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to New() first so the designer controls, including ModelTabControlAdv, exist before
    ''' Initialize adds tabs to them.
    ''' </summary>
    Public Sub New(ByVal modelToShow As Model)

        Me.New()


        Initialize(modelToShow)

        ' The matching RemoveHandler is in ModelGUIControl_Disposed. Both must be kept, or the
        ' main form keeps calling into a disposed control.
        AddHandler fMainForm.ModelChanged, AddressOf Me.fMainForm_ModelChanged
    End Sub

    '''<summary> Sets-up the GUI to display the model provided. </summary>
    '''<remarks></remarks>
    Private Sub Initialize(ByVal modelToShow As Model)

        ' Layout is suspended and the refresh flag is raised so that tab creation happens in one
        ' pass and any map removals triggered during setup are only queued.
        SuspendLayout()
        IsGUIRefreshSuspended = True
        ' Must be assigned before the tabs are built, because RefreshPropertiesFromModel and the
        ' map routines read ModelRepresented. Assigning the WithEvents field also hooks the
        ' model's events.
        m_model = modelToShow

        ApplyContextMenuImages()

        ' initialize ribbon and tabs
        With ModelTabControlAdv
            .ShowSeparator = True
            .TextAlignment = StringAlignment.Center
            .TextLineAlignment = StringAlignment.Center
            .DisableInactivePageImage = True
        End With
        ' The Approval Manager is added first and Work Sequences second, so they sit before every
        ' map tab. Index 0, which ActiveView falls back to, is therefore the Approval Manager.
        AddApprovalsManager()
        AddWorkSequencesView()

        'initialize name and network tabs and activate model GUI vars
        RefreshPropertiesFromModel()

        ResumeLayout()
        ' Clearing the flag through the property runs InitializeOrRefreshMaps again, which also
        ' removes any map tabs queued during setup, and raises GUIRefreshStateUpdated(False).
        IsGUIRefreshSuspended = False


    End Sub

    Private Sub ApplyContextMenuImages()
        ' Each image is looked up by a key string from the main form's image store.
        CutMenuItem.Image = FUTURE.fMainForm.GetFuturesImage("cut")
        CopyMenuItem.Image = FUTURE.fMainForm.GetFuturesImage("copy")
        PasteMenuItem.Image = FUTURE.fMainForm.GetFuturesImage("paste")
        DeleteMenuItem.Image = FUTURE.fMainForm.GetFuturesImage("delete")
        ViewForecastMenuItem.Image = FUTURE.fMainForm.GetFuturesImage("chart")
    End Sub


    ''' <summary>
    ''' Searches the current model for map entities (reservoirs, networks) and adds Map GUIs not already in the form.
    ''' </summary>
    Public Sub InitializeOrRefreshMaps()

        ' For each entity, this either adds a map view or refreshes the existing view's tab text
        ' and icon. Running it repeatedly does not add a second tab for an entity that is already
        ' shown.
        With ModelRepresented

            ' The single reservoirs container is wrapped in a one-element list so the same
            ' add-or-refresh routine handles it and the networks collection.
            AddOrRefreshEntitiesWithGUIMaps(New List(Of ReservoirsContainer)({.MyReservoirsContainer}))
            AddOrRefreshEntitiesWithGUIMaps(.Networks)
        End With

        ' The removal queue is drained only when refresh is not suspended. Otherwise entries stay
        ' queued for the next call made after the flag clears.
        If Not m_IsGUIRefreshSuspended Then
            For Each entityMapToRemove As IEntityWithMapGUI In m_EntityMapsForRemoval
                RemoveModelViewControl(entityMapToRemove)
            Next

            m_EntityMapsForRemoval.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Fits view of each map contained within the form.
    ''' </summary>
    Friend Sub ZoomToFitAllMaps()

        ' Only views that implement IModelViewMap are zoomed. The TryCast skips the approvals and
        ' work-sequence views.
        Dim curMap As IModelViewMap
        For Each modelView As ModelViewControl In GetModelViews()
            curMap = TryCast(modelView, IModelViewMap)
            If curMap IsNot Nothing Then
                curMap.mapGUI.ZoomToFit(False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans the direct child controls of every tab for an IModelViewMap whose EntityRepresented is
    ''' the same object reference as entityToFind. Returns the first match, or Nothing when the
    ''' entity has no map tab.
    ''' </summary>
    Private Function FindMapModelView(ByVal entityToFind As IEntityWithMapGUI) As ModelViewControl


        For Each tTab As TabPageAdv In ModelTabControlAdv.TabPages
            For Each tTabControl As Object In tTab.Controls
                Dim CurrentModelView As IModelViewMap = TryCast(tTabControl, IModelViewMap)
                If CurrentModelView IsNot Nothing Then
                    If CurrentModelView.EntityRepresented Is entityToFind Then

                        Return CType(CurrentModelView, ModelViewControl)

                    End If
                End If
            Next

        Next

        Return Nothing
    End Function


    ''' <summary>
    ''' Returns Nothing when the entity has no map view, or when the view's parent is not an
    ''' EvvezoTabPageAdv. Tabs made by AddTabPageForModelView are always that type.
    ''' </summary>
    Private Function FindParentTab(ByVal entityToFind As IEntityWithMapGUI) As EvvezoTabPageAdv

        Dim modelView As ModelViewControl = FindMapModelView(entityToFind)
        If modelView IsNot Nothing Then

            Return TryCast(modelView.Parent, EvvezoTabPageAdv)
        Else

            Return Nothing
        End If
    End Function

    Friend Sub DisplayApprovalsView()

        ' m_MACTable becomes Nothing once its tab is removed. SelectParentTab ignores Nothing, so
        ' this call then does nothing.
        SelectParentTab(Me.m_MACTable)

    End Sub

    Friend Sub DisplayMapView(ByVal entityToDisplay As IEntityWithMapGUI)

        ' If the entity has no map tab, FindMapModelView returns Nothing and the selected tab is
        ' left unchanged.
        SelectParentTab(FindMapModelView(entityToDisplay))

    End Sub

    ''' <summary>
    ''' Only a view hosted directly on a tab page can be brought forward. Setting SelectedTab raises
    ''' SelectedIndexChanged, which is handled further down.
    ''' </summary>
    Private Sub SelectParentTab(ByVal viewToDisplay As ModelViewControl)
        If viewToDisplay IsNot Nothing Then

            Dim ptabPage As TabPageAdv = TryCast(viewToDisplay.Parent, TabPageAdv)

            If ptabPage IsNot Nothing Then

                Me.ModelTabControlAdv.SelectedTab = ptabPage
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects every ModelViewControl hosted directly on a tab, in tab order. The list includes
    ''' the approvals and work-sequence views as well as the maps.
    ''' </summary>
    Public Function GetModelViews() As List(Of ModelViewControl)
        Dim allEntitiesWithGUIMaps As New List(Of ModelViewControl)
        For Each tTab As TabPageAdv In Me.ModelTabControlAdv.TabPages

            For Each tTabControl As Object In tTab.Controls

                Dim CurrentModelView As ModelViewControl = TryCast(tTabControl, ModelViewControl)
                If CurrentModelView IsNot Nothing Then
                    allEntitiesWithGUIMaps.Add(CurrentModelView)
                End If
            Next

        Next

        Return allEntitiesWithGUIMaps
    End Function

    ''' <summary>
    ''' Adds a map view for each entity not yet shown, and refreshes the tabs of those already shown.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddOrRefreshEntitiesWithGUIMaps(ByVal mapEntityListToRefresh As IEnumerable(Of IEntityWithMapGUI))
        ' An empty sequence adds and refreshes nothing.
        If mapEntityListToRefresh.Any Then


            For Each iMap As IEntityWithMapGUI In mapEntityListToRefresh
                ' The lookup is by reference. An entity that is already shown only gets its tab
                ' renamed and re-iconed.
                If FindMapModelView(iMap) Is Nothing Then
                    AddMapView(iMap)
                Else
                    RefreshModelViewMapTab(iMap)
                End If
            Next

        End If

    End Sub

    Private Sub AddApprovalsManager()
        ' The reference is kept in m_MACTable so DisplayApprovalsView and fMainForm_ModelChanged
        ' can reach the approvals table directly.
        m_MACTable = New MACTableForm(Me)

        Dim tabPage As TabPageAdv = AddTabPageForModelView(m_MACTable)

        tabPage.Text = "Approval Manager"
        tabPage.Image = FUTURE.fMainForm.GetFuturesImage("approvals")
    End Sub

    Private Sub AddWorkSequencesView()
        m_WorkSequencesView = New workSequenceViewControl(Me)

        Dim tabPage As TabPageAdv = AddTabPageForModelView(m_WorkSequencesView)

        tabPage.Text = "Work Sequences"
        tabPage.Image = FUTURE.fMainForm.GetFuturesImage("worksequence")
    End Sub

    Private Sub AddMapView(ByVal entityToRepresent As IEntityWithMapGUI)

        Dim newTabView As ModelViewControl

        ' The comparison uses GetType Is, which is exact, so only objects whose runtime type is
        ' exactly Network or ReservoirsContainer match here. Subclasses do not.
        If entityToRepresent.GetType Is GetType(Network) Then
            newTabView = New NetworkMap(Me, entityToRepresent)
        ElseIf entityToRepresent.GetType Is GetType(ReservoirsContainer) Then
            newTabView = New ReservoirsMap(Me, entityToRepresent)
        End If

        ' The view must be hosted on its tab before RefreshModelViewMapTab runs. That method finds
        ' the view through its parent tab, and finds nothing before the view is hosted.
        AddTabPageForModelView(newTabView)
        RefreshModelViewMapTab(entityToRepresent)

    End Sub

    ''' <summary>
    ''' Adds a tabpage for the control provided by the view.
    ''' </summary>
    ''' <param name="viewControlToHost"></param>
    ''' <remarks></remarks>
    Private Function AddTabPageForModelView(viewControlToHost As ModelViewControl) As TabPageAdv

        ' The tab is created as EvvezoTabPageAdv so that the casts in FindParentTab and
        ' RefreshModelViewMapTab succeed.
        Dim newTabPg As New EvvezoTabPageAdv


        newTabPg.Controls.Add(viewControlToHost)
        ' Tab icons are shown at 24×24 pixels, and the hosted view is docked to fill the whole
        ' page.
        newTabPg.ImageSize = New Size(24, 24)
        viewControlToHost.Dock = DockStyle.Fill

        ModelTabControlAdv.TabPages.Add(newTabPg)


        Return newTabPg

    End Function

    ''' <summary>
    ''' Removes the control for provided view (and the associated tab).
    ''' </summary>
    ''' <param name="modelViewToRemove"></param>
    ''' <remarks></remarks>
    Private Sub RemoveModelViewControl(modelViewToRemove As ModelViewControl)

        ' Removes the tab page that hosts the view and disposes it. Disposing a WinForms control
        ' also disposes the controls it contains, including the view.
        If modelViewToRemove IsNot Nothing Then
            Dim ParentTab As TabPageAdv = TryCast(modelViewToRemove.Parent, TabPageAdv)

            ' A view that is not hosted on a tab page is left untouched.
            If ParentTab IsNot Nothing Then
                ' Clears the field when the removed view is the approvals table, so the field does
                ' not keep a reference to a disposed control.
                If modelViewToRemove Is Me.m_MACTable Then m_MACTable = Nothing
                ModelTabControlAdv.TabPages.Remove(ParentTab)
                ParentTab.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' If entity is currently undergoing a GUI refresh, adds to a queue to be cleared after end of refresh.
    ''' </summary>
    ''' <param name="entityToRemove"></param>
    ''' <remarks></remarks>
    Private Sub RemoveModelViewControl(ByVal entityToRemove As IEntityWithMapGUI)

        ' While refresh is suspended the entity is only queued. InitializeOrRefreshMaps removes it
        ' after the flag is cleared.
        If m_IsGUIRefreshSuspended Then
            m_EntityMapsForRemoval.Add(entityToRemove)

            Return
        End If

        Dim modelViewToRemove As ModelViewControl = FindMapModelView(entityToRemove)
        ' Calls the ModelViewControl overload. If the entity has no view, Nothing is passed and
        ' nothing is removed.
        RemoveModelViewControl(modelViewToRemove)
    End Sub

    ''' <summary>
    ''' Sets the tab caption to the entity's Name and picks the icon from DiagramMapType. Any other
    ''' map type clears the icon. Only tabs of type EvvezoTabPageAdv are updated.
    ''' </summary>
    Private Sub RefreshModelViewMapTab(entityChanged As IEntityWithMapGUI)
        Dim mMapView As ModelViewControl

        mMapView = FindMapModelView(entityChanged)

        If mMapView IsNot Nothing Then
            Dim ParentTab As EvvezoTabPageAdv = TryCast(mMapView.Parent, EvvezoTabPageAdv)
            If ParentTab IsNot Nothing Then
                ParentTab.Text = entityChanged.Name
                Select Case entityChanged.DiagramMapType
                    Case DiagramMapTypes.Reservoirs
                        ParentTab.Image = FUTURE.fMainForm.GetFuturesImage("reservoirs")

                    Case DiagramMapTypes.ProductionNetwork
                        ParentTab.Image = FUTURE.fMainForm.GetFuturesImage("networkproduction")
                    Case DiagramMapTypes.WaterInjectionNetwork
                        ParentTab.Image = FUTURE.fMainForm.GetFuturesImage("networkwaterinjection")
                    Case DiagramMapTypes.GasInjectionNetwork
                        ParentTab.Image = FUTURE.fMainForm.GetFuturesImage("networkgasinjection")

                    Case Else
                        ParentTab.Image = Nothing
                End Select
            End If
        End If
    End Sub


    ''' <summary>
    ''' Changes the images on tabs of maps whose color trigger will use the user-selected color for oil.
    ''' (i.e. map colored by Phase or Reservoir Name).
    ''' </summary>
    Friend Sub RefreshTabImagesWithOilColor()

        ' Only the reservoirs tab and the gas-injection network tabs are re-imaged here. Tabs of
        ' other network types keep their current images.
        Dim mTabPage As EvvezoTabPageAdv

        mTabPage = FindParentTab(Me.ModelRepresented.MyReservoirsContainer)
        If mTabPage IsNot Nothing Then
            mTabPage.Image = FUTURE.fMainForm.GetFuturesImage("reservoirs")
        End If
        For Each mNetwork As Network In Me.ModelRepresented.Networks
            If mNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                mTabPage = FindParentTab(mNetwork)
                If mTabPage IsNot Nothing Then
                    mTabPage.Image = FUTURE.fMainForm.GetFuturesImage("networkgasinjection")
                End If
            End If
        Next
    End Sub

#End Region

#Region "Properties"


    Private Sub Model_EntityAdded(e As FutureEventArgs) Handles m_model.EntityAdded

        ' The model's event arguments carry their own model, so the reference check limits the
        ' handling to this window's model. Only entities that implement IEntityWithMapGUI get a
        ' map tab.
        If (e.Item IsNot Nothing AndAlso Me.ModelRepresented Is e.Model) Then

            If TypeOf (e.Item) Is IEntityWithMapGUI Then
                AddMapView(TryCast(e.Item, IEntityWithMapGUI))

            End If
        End If

    End Sub

    Private Sub Model_EntityRemoved(e As FutureEventArgs) Handles m_model.EntityRemoved

        If (e.Item IsNot Nothing AndAlso Me.ModelRepresented Is e.Model) Then

            If TypeOf (e.Item) Is IEntityWithMapGUI Then
                ' Goes through the entity overload, so while refresh is suspended the removal is
                ' only queued.
                RemoveModelViewControl(TryCast(e.Item, IEntityWithMapGUI))
            End If
        End If
    End Sub

    Private Sub Model_EntityChanged(e As FutureEventArgs) Handles m_model.EntityChanged


        If (e.Item IsNot Nothing AndAlso Me.ModelRepresented Is e.Model) Then


            If TypeOf (e.Item) Is IEntityWithMapGUI Then
                ' A changed entity keeps its tab, which is re-captioned with the entity's current
                ' name and given the icon for its current map type.
                RefreshModelViewMapTab(TryCast(e.Item, IEntityWithMapGUI))
            End If

        End If
    End Sub

    ''' <summary>
    ''' The main form raises ModelChanged for any model, so the handler acts only when the event's
    ''' model is this one.
    ''' </summary>
    Private Sub fMainForm_ModelChanged(e As FutureEventArgs)
        If (Me.ModelRepresented Is e.Model) Then
            RefreshPropertiesFromModel()


            ' A StartDate change only recomputes the reserves and cumulatives at start in each
            ' row, asynchronously. Any other property change triggers a full table refresh.
            If e.PropertyName = "StartDate" Then
                m_MACTable.RefreshAllRowsReservesAndCumsAtStart_Async()
            Else
                m_MACTable.FullTableRefresh()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the model name into the window caption, then reconciles the map tabs with the model's
    ''' reservoirs container and networks.
    ''' </summary>
    Private Sub RefreshPropertiesFromModel()
        With ModelRepresented
            Text = .Name
        End With

        InitializeOrRefreshMaps()

    End Sub

    Public ReadOnly Property ModelRepresented As Model
        Get
            Return m_model
        End Get
    End Property

    ''' <summary>
    ''' Returns the first ModelViewControl on the selected tab, or Nothing if that tab holds none.
    ''' </summary>
    Public ReadOnly Property ActiveView As ModelViewControl
        Get
            Dim mControl As ModelViewControl
            ' Side effect: when no tab is selected, the getter selects the first tab (the Approval
            ' Manager), which raises SelectedIndexChanged.
            If ModelTabControlAdv.SelectedTab Is Nothing Then ModelTabControlAdv.SelectedIndex = 0


            For Each tControl As Object In ModelTabControlAdv.SelectedTab.Controls

                mControl = TryCast(tControl, ModelViewControl)
                If mControl IsNot Nothing Then Return mControl

            Next
            mControl = Nothing
            Return mControl

        End Get
    End Property

    Friend ReadOnly Property ActiveMap As IModelViewMap

        Get
            ' Nothing when the active view is not a map, for example on the Approval Manager or
            ' Work Sequences tab.
            Return TryCast(ActiveView, IModelViewMap)
        End Get
    End Property

    Private Sub ModelMainGUIControl_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A close is allowed to proceed when there is no model or the model is already closing
            ' or deleted. Otherwise the main form's CloseModel is called and this close is
            ' cancelled.
            If ModelRepresented Is Nothing OrElse
                    ModelRepresented.IsClosing OrElse ModelRepresented.IsDeleted Then Return

            fMainForm.CloseModel(ModelRepresented, False)

            e.Cancel = True ' Deferred to closure of the model form (see fMainForm.CloseModel)

        Catch ex As Exception
            ' On an exception, the refresh flag is cleared through the property, which also
            ' reconciles the maps and raises GUIRefreshStateUpdated.
            IsGUIRefreshSuspended = False
        End Try
    End Sub

    Private Sub ModelGUIControl_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed

        ' Detaches from the main form's ModelChanged. Clearing the WithEvents field detaches the
        ' model's event handlers.
        If fMainForm IsNot Nothing Then RemoveHandler fMainForm.ModelChanged, AddressOf Me.fMainForm_ModelChanged
        If (Not IsNothing(m_model)) Then m_model = Nothing

    End Sub

    ''' <summary>
    ''' Setting False reconciles the maps right away. Setting True does not refresh anything.
    ''' </summary>
    Friend Property IsGUIRefreshSuspended() As Boolean
        Get
            Return m_IsGUIRefreshSuspended
        End Get

        Set(newValue As Boolean)
            ' The field is written before InitializeOrRefreshMaps runs, so that call sees the flag
            ' as False and drains the removal queue. The event is raised on every assignment, even
            ' when the value does not change.
            m_IsGUIRefreshSuspended = newValue
            If Not m_IsGUIRefreshSuspended Then InitializeOrRefreshMaps()
            RaiseEvent GUIRefreshStateUpdated(newValue)

        End Set
    End Property

    ''' <summary>
    ''' Raised by the IsGUIRefreshSuspended setter with the value just assigned.
    ''' </summary>
    Public Event GUIRefreshStateUpdated(ByVal newValue As Boolean)


    Private Sub ModelTabControlAdv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ModelTabControlAdv.SelectedIndexChanged

        ' Uses an exact type comparison to tell which kind of view is now on the selected tab.
        Dim activeViewType As Type = ActiveView.GetType

        If activeViewType Is GetType(NetworkMap) Then
            Dim nTabPage As NetworkMap


            nTabPage = TryCast(ActiveView, NetworkMap)

            If nTabPage IsNot Nothing Then
                ' Selecting a network map makes that network the model's active network and sets
                ' the main form's well filter to the current node.
                Me.ModelRepresented.ActiveNetwork = nTabPage.NetworkRepresented

                fMainForm.wellFilterOption = SelectWellForm.filterOptions.currentNode

            End If

        ElseIf activeViewType Is GetType(ReservoirsMap) Then
            ' Selecting the reservoirs map sets the well filter to the current reservoir. Other
            ' views leave the filter as it was.
            fMainForm.wellFilterOption = SelectWellForm.filterOptions.currentReservoir


        End If
        ' Menu visibility is updated on every tab change, whatever the view type.
        fMainForm.UpdateMenuVisibility()

    End Sub

#Region " Entity Selection Methods and Properties "
    ''' <summary>
    ''' List of currently selected items in the entity in the ActiveView, if found.
    ''' </summary>
    ''' <returns></returns>
    Friend ReadOnly Property GetSelectedEntities() As List(Of EntityInModel)
        Get
            ' Returns an empty list rather than Nothing when there is no view, so callers can use
            ' Count or Any without a null check.
            If ActiveView IsNot Nothing Then

                Return ActiveView.GetSelectedEntities
            Else
                Return New List(Of EntityInModel)
            End If
        End Get
    End Property

    Friend Function GetSortedNamesOfSelectedEntities() As SortedSet(Of String)

        ' Names are sorted by the default string comparer, and duplicate names collapse into a
        ' single entry.
        Return New SortedSet(Of String)(GetSelectedEntities.Select(Function(x) x.Name))

    End Function

    ''' <summary>
    ''' Gets or Set first selected item as determined by the ActiveView.
    ''' Typically, the single selection on Map, or the first active entity on the Table view.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Friend Property ActiveEntity As EntityInModel
        Get
            If ActiveView IsNot Nothing Then
                Return ActiveView.ActiveEntity
            Else
                Return Nothing
            End If

        End Get
        Set(value As EntityInModel)
            ' Setting the property does nothing when there is no active view.
            If ActiveView IsNot Nothing Then ActiveView.ActiveEntity = value

        End Set
    End Property

#End Region
#End Region

#Region "Methods (Core)"

    Friend Overrides Sub DeleteSelectedItems()
        Dim aEntitiesToRemove = GetSelectedEntities

        ' Stops silently when nothing is selected or there is no active view.
        If aEntitiesToRemove Is Nothing OrElse aEntitiesToRemove.Any = False _
               OrElse ActiveView Is Nothing _
           Then Exit Sub


        If Not CheckIfDeletionIsOkay(aEntitiesToRemove) Then
            Exit Sub
        End If


        ' A single UserEdit groups every deletion so that one undo restores them all. For example,
        ' three selected items give the description "Deletion of 3 items".
        Dim mUserEdit = New UserEdit(ModelRepresented, "Deletion of " & aEntitiesToRemove.Count.ToString & " items")

        For Each mEntity As EntityInModel In aEntitiesToRemove
            ' Entities already marked deleted are skipped.
            If Not mEntity.IsDeleted Then
                mEntity.Delete(mUserEdit)
            End If
        Next

        ' The undo group is submitted before the model is marked unsaved and listeners are
        ' notified.
        mUserEdit.SubmitGroupToDbForUndoChanges()
        ModelRepresented.ChangesMadeButNotSaved = True
        ModelRepresented.RaiseUserActionCompletedEvent(Me)

    End Sub

    ''' <summary>
    ''' Returns True for an empty list without showing any dialog. Returns False with a warning when
    ''' the list contains the head node. Otherwise it asks for confirmation.
    ''' </summary>
    Private Function CheckIfDeletionIsOkay(entityList As List(Of EntityInModel)) As Boolean
        'gets user confirmation that deletion should go ahead


        If entityList Is Nothing OrElse entityList.Count = 0 Then
            Return True

        ElseIf Utilities.IsHeadNodeInList(entityList) Then

            EvvezoTaskDialog.EvvezoMessageBox.Show("The head node cannot be deleted.", "Delete Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False

        End If

        ' The type name of the first entity is used for the whole list. For example, 2 Nodes with
        ' 5 sub-entities give "Do you wish to delete 2 Node(s) with 5 sub-node(s) or well(s)?".
        Dim mEntityName = entityList.First.GetType.Name

        Dim subAndDependentEntitiesCount As Integer = Utilities.GetSubEntitiesCount(entityList)

        Dim sMessageText As String
        If subAndDependentEntitiesCount > 0 Then
            'has sub-entities
            Dim dependentEntityName As String
            Select Case entityList.First.GetType
                Case GetType(Node)
                    dependentEntityName = "sub-node(s) or well(s)"
                Case GetType(Reservoir)
                    dependentEntityName = "well(s)"
                Case Else
                    dependentEntityName = "dependent item(s)"

            End Select

            sMessageText = "Do you wish to delete " & entityList.Count.ToString & " " & mEntityName &
                "(s) with " & subAndDependentEntitiesCount.ToString & " " & dependentEntityName & "?"

        Else    'no sub-entities

            sMessageText = "Do you wish to delete " & entityList.Count.ToString & " " & mEntityName & "(s)?"

        End If

        ' Button2 (No) is the default, so pressing Enter cancels the deletion.
        If EvvezoTaskDialog.EvvezoMessageBox.Show(sMessageText, "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Return True
        Else
            Return False

        End If
    End Function

    Friend Overrides Sub CutSelectedItems()
        ' The shared clipboard list is emptied before any check, so an empty selection or a
        ' refused cut leaves it empty.
        fMainForm.EntitiesInClipboard.Clear()

        Dim entitiesToBeCut As List(Of EntityInModel) = GetSelectedEntities

        If entitiesToBeCut Is Nothing OrElse entitiesToBeCut.Count = 0 Then
            fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftNothing
            Exit Sub
        End If

        ' The active view decides whether its selection may be cut. With no active view, the cut
        ' is refused.
        If Not IsCutAllowed() Then
            Return
        End If

        For Each mEntity As EntityInModel In entitiesToBeCut
            mEntity.AddToClipboard()
        Next

        fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftCut
        ' Only a session marker is placed on the Windows clipboard, with no text. Paste_INTERNAL
        ' later checks this marker.
        My.Computer.Clipboard.SetData(FutureApp.FUTUREDataFormat.Name, New SerializableSessionID)

    End Sub

    Private Function IsCutAllowed() As Boolean
        'checks whether the active view allows
        ' cut of selected entities

        If ActiveView IsNot Nothing Then
            Return ActiveView.IsCutAllowed

        End If


        Return False
    End Function


    ''' <summary>
    ''' Works like a cut without the IsCutAllowed check. Also puts the view's text form of the
    ''' selection on the Windows clipboard.
    ''' </summary>
    Friend Overrides Sub CopySelectedItems()
        fMainForm.EntitiesInClipboard.Clear()

        Dim EntitiesToBeCopied As List(Of EntityInModel) = GetSelectedEntities

        If EntitiesToBeCopied Is Nothing OrElse EntitiesToBeCopied.Count = 0 Then
            fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftNothing
            Exit Sub
        End If

        For Each mEntity As EntityInModel In EntitiesToBeCopied
            mEntity.AddToClipboard()
        Next

        fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftCopy

        CopySelectionAsTextToWindowsClipboard()
    End Sub

    Friend Sub CopySelectionAsTextToWindowsClipboard()

        If ActiveView IsNot Nothing Then
            Dim textToCopy As DataObject = ActiveView.GetDataForWindowsClipboard()
            ' The session marker is added to the same data object as the text, so other programs
            ' can paste the text and this application can still check the session.
            textToCopy.SetData(FutureApp.FUTUREDataFormat.Name, New SerializableSessionID)

            My.Computer.Clipboard.SetDataObject(textToCopy)
        End If


    End Sub

    Friend Overrides Sub PasteFromClipboard()

        ' True means that sub-entities are pasted along with each clipboard entity.
        Paste_INTERNAL(True)
    End Sub

    Friend Sub PasteEntityFormat()

        ' The formatting source is the first entity in the shared clipboard list.
        Dim sourceEntity As IEntityWithPrimaryDiagram = TryCast(fMainForm.EntitiesInClipboard.FirstOrDefault, IEntityWithPrimaryDiagram)

        ' The null-conditional operator yields Nothing when sourceEntity is Nothing, so this one
        ' check covers an empty clipboard, a non-diagram entity and missing pictogram properties.
        If sourceEntity?.PictogramProps Is Nothing Then

            EvvezoTaskDialog.EvvezoMessageBox.Show("Clipboard is empty, or entity does not have diagram properties.", "Paste Failed")
            Exit Sub

        End If

        'iterate through all selected entities with a diagram
        Dim selectedEntities = GetSelectedEntities()
        Dim selectedEntitiesWithDiagram As New List(Of IEntityWithPrimaryDiagram)
        ' Only selected entities that have pictogram properties receive the format. Others are
        ' skipped silently.
        For Each selEntity As EntityInModel In selectedEntities
            Dim selDiagramEntity As IEntityWithPrimaryDiagram = TryCast(selEntity, IEntityWithPrimaryDiagram)
            If selDiagramEntity?.PictogramProps IsNot Nothing Then
                selectedEntitiesWithDiagram.Add(selDiagramEntity)
            End If

        Next

        If selectedEntitiesWithDiagram.Count = 0 Then
            EvvezoTaskDialog.EvvezoMessageBox.Show("There is no entity selected to paste to, or selected entity does not have diagram properties.", "Paste Failed")
            Exit Sub

        End If

        Dim UserEdit As New UserEdit(Me.ModelRepresented, "Paste formatting")

        For Each mEntity As IEntityWithPrimaryDiagram In selectedEntitiesWithDiagram
            ' Each target is recorded in the UserEdit before its properties are overwritten, so
            ' undo can restore them. If recording fails, the exception is ignored and the format
            ' is still copied.
            Try
                ' add to user edit to allow undo
                UserEdit.AddIndividualEdit(mEntity)
            Catch ex As Exception
            End Try

            ' copy format
            sourceEntity.PictogramProps.CopySettingsTo(mEntity.PictogramProps)

        Next

        UserEdit.SubmitGroupToDbForUndoChanges()

    End Sub

    Friend Overrides Sub PasteUnaccompanied()
        ' Pasting without sub-entities is allowed only when the clipboard status is copy. Any
        ' other status shows the message below.
        If fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftCopy Then
            Paste_INTERNAL(False)

        Else    'cut items cannot be pasted unaccompanied, i.e. only copied items can be pasted at same parent
            EvvezoTaskDialog.ShowInformationMessage(fMainForm,
                                           "The entity in the clipboard was cut, not copied. " &
                                           "Please use Paste instead.", "", "Paste Unaccompanied Failed", "")

        End If
    End Sub


    Private Sub Paste_INTERNAL(ByVal IncludeSubEntities As Boolean)
        ' Checks run in order: the clipboard must be non-empty, then the Windows clipboard marker
        ' must match this session.
        If fMainForm.EntitiesInClipboard.Count = 0 Then
            EvvezoTaskDialog.EvvezoMessageBox.Show("Clipboard is empty.", "Paste", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If Not IsCopyPasteFromSameSessionID() Then
            EvvezoTaskDialog.EvvezoMessageBox.Show("Copy and paste between different sessions of FUTURES is not supported. Please open the two FUTURES models in the same FUTURES application window.", "FUTURE",
                                           MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


        'paste at parent of active entity
        Dim currentEntity = ActiveEntity
        PasteClipboardEntitiesTo(currentEntity, IncludeSubEntities)
        ActiveEntity = currentEntity

    End Sub

    Private Function IsCopyPasteFromSameSessionID() As Boolean
        ' Returns True only when the Windows clipboard holds this application's data format with a
        ' SessionID equal to FutureApp.SessionID. If anything else has replaced the Windows
        ' clipboard since the copy, the check fails even when the internal list is not empty.
        Dim iDataObject As IDataObject = My.Computer.Clipboard.GetDataObject

        If iDataObject.GetDataPresent(FutureApp.FUTUREDataFormat.Name) Then
            If String.Equals(CType(iDataObject.GetData(FutureApp.FUTUREDataFormat.Name), SerializableSessionID).SessionID, FutureApp.SessionID) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' If models have different scenarios, user will need to map the scenario names. Returns false if user declines mapping process.
    ''' </summary>
    ''' <param name="sourceModel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CheckScenarioMapping(sourceModel As Model) As Boolean

        ' Matching scenario names need no mapping and no user interface.
        If sourceModel.ScenarioNamesMatch(ModelRepresented) Then Return True

        'different scenario names
        If sourceModel.Scenarios.Count = 1 Then
            'automatic pasting of single scenario to single scenario
            Using scenarioMapForm As New MapScenarioNames(sourceModel, ModelRepresented)

                ' With a single source scenario, the mapping form is built but never shown, and
                ' its mapping is stored directly. This branch always returns True.
                scenarioMapForm.StoreScenarioMapping()

                scenarioMapForm.Close()
            End Using

            Return True
        Else

            EvvezoTaskDialog.EvvezoMessageBox.Show("Models contain mismatched scenarios. Please assign corresponding scenarios.", "Multi-scenario mismatch")

            Using scenarioMapForm As New MapScenarioNames(sourceModel, ModelRepresented)

                ' With several source scenarios, the user maps them in a modal dialog. Only OK
                ' continues the paste.
                If scenarioMapForm.ShowDialog(fMainForm) = DialogResult.OK Then
                    Return True
                Else
                    Return False

                End If
            End Using
        End If

    End Function

    ''' <summary>
    ''' Creates the user edit (for undo) that describes the paste of the clipboard entities.
    ''' </summary>
    Private Function CreateUserEditForPaste() As UserEdit

        ' Builds the undo description. One entity named Well1 gives "Pasting Well1". Three Node
        ' entities give "Pasting 3 Nodes", using the first entity's type name. A different source
        ' model appends " (from <model name>)".
        If fMainForm.EntitiesInClipboard.Count = 0 Then Throw New FUTUREException("Attempted to Paste but FUTURES clipboard is empty.")

        Dim firstClipboardEntity As EntityInModel = fMainForm.EntitiesInClipboard.First

        Dim userEditText As String
        If fMainForm.EntitiesInClipboard.Count = 1 Then
            userEditText = "Pasting " & firstClipboardEntity.Name
        Else
            userEditText = "Pasting " & fMainForm.EntitiesInClipboard.Count.ToString &
                " " & firstClipboardEntity.GetType.Name & "s"

        End If

        If ModelRepresented IsNot firstClipboardEntity.ParentModel Then
            userEditText = userEditText & " (from " & firstClipboardEntity.ParentModel.Name & ")"
        End If

        Dim mUserEdit As New UserEdit(ModelRepresented, userEditText)

        Return mUserEdit


    End Function

    Private Sub PasteClipboardEntitiesTo(ByVal DestinationEntity As EntityInModel, ByVal IncludeSubEntities As Boolean)

        ' The source model is taken from the first clipboard entity. It is used for scenario
        ' mapping and, after a cut, to mark that model as changed.
        Dim sourceModel As Model = fMainForm.EntitiesInClipboard.First.ParentModel

        ' Exit Sub inside this Try leaves the whole method, so a declined scenario mapping also
        ' skips the unsaved flag, the notifications and the state resets at the end.
        Try 'checks

            'check for scenario mismatch
            If Not CheckScenarioMapping(sourceModel) Then Exit Sub

            'create user edit (for undo functionality)
            Dim mUserEdit As UserEdit = CreateUserEditForPaste()

            Dim errMessage As String = ""

            Dim clipboardEntities As New List(Of EntityInModel)
            ' The loop runs over a copy of the shared list, so changes to EntitiesInClipboard
            ' during pasting do not affect it.
            clipboardEntities.AddRange(fMainForm.EntitiesInClipboard)


            ' These main-form lists are read after the paste loop to reconnect missing parents.
            ' They are cleared before and after the paste so that only this paste's entries are
            ' processed.
            fMainForm.NodesMissingStepParentAfterPaste.Clear()
            fMainForm.PlannedChangesMissingNewParentOrStepAfterPaste.Clear()

            For Each mEntity As EntityInModel In clipboardEntities
                'copy entity sequentially, record the errors

                Try
                    ' An entity goes under the destination when there is one and it accepts the
                    ' entity. Otherwise it is pasted at model level.
                    If DestinationEntity IsNot Nothing AndAlso mEntity.IsValidForPaste(DestinationEntity) Then
                        mEntity.PasteToEntity(DestinationEntity, fMainForm.CutCopyStatus, mUserEdit, IncludeSubEntities)
                    Else
                        mEntity.PasteToModel(ModelRepresented, fMainForm.CutCopyStatus, mUserEdit, IncludeSubEntities)

                    End If

                Catch ex As Exception
                    ' A failure is logged without interrupting the loop. The entity's name is
                    ' collected so that one summary message lists every failure.
                    Utilities.ErrorsFromGUI(False, ex, "Error when pasting '" & mEntity.Name & "'.", Nothing)

                    errMessage &= mEntity.Name & vbLf
                End Try

            Next

            If Not String.IsNullOrWhiteSpace(errMessage) Then
                EvvezoTaskDialog.EvvezoMsgBox("Errors encountered when pasting the following. See Session Log for more details. " & vbLf & errMessage, MsgBoxStyle.Exclamation, "Errors during Pasting")

            End If

            Dim lostSettingsMessage As String = ""


            'reconnect step-parents and new parent nodes
            For Each stepParentMissing As Node.StepParentMissingDuringPaste In fMainForm.NodesMissingStepParentAfterPaste
                ' Names are resolved only after every entity has been pasted, so a step-parent
                ' that arrives later in the same batch can still be found. Unresolved names are
                ' logged and listed for the user.
                Dim nNode As Node = ModelRepresented.NodeFoundFromName(stepParentMissing.NameMissed, False, False)
                If nNode IsNot Nothing Then
                    stepParentMissing.ForNode.StepParentNode = nNode
                Else
                    Utilities.WriteToLog(stepParentMissing.ForNode.Name & " - PROBLEM - unable to find step-parent Node '" & stepParentMissing.NameMissed & "'", False, ModelRepresented, Utilities.LogEntry.EntryTypes.Information)
                    lostSettingsMessage &= stepParentMissing.ForNode.Name & vbLf
                End If
            Next

            'reconnect step-parent and new parent nodes
            For Each newParent As PlannedChangeProperties.NewParentOrStepParentMissingDuringPaste In fMainForm.PlannedChangesMissingNewParentOrStepAfterPaste
                Dim nNode As Node = ModelRepresented.NodeFoundFromName(newParent.NameMissed, False, False)
                If nNode IsNot Nothing Then
                    ' IsStepParent chooses which field of the planned change receives the node
                    ' that was found.
                    If newParent.IsStepParent Then
                        newParent.ForPlannedChangeProperties.NewStepParent = nNode
                    Else
                        newParent.ForPlannedChangeProperties.NewParentNode = nNode
                    End If
                Else
                    Dim parentTypeText As String


                    If newParent.IsStepParent Then
                        parentTypeText = "Step-Parent"
                    Else
                        parentTypeText = "Parent"
                    End If

                    Utilities.WriteToLog(newParent.ForPlannedChangeProperties.Name & " - PROBLEM - unable to find new " & parentTypeText & " Node '" & newParent.NameMissed & "'", False, ModelRepresented, Utilities.LogEntry.EntryTypes.Information)
                    lostSettingsMessage &= newParent.ForPlannedChangeProperties.Name & vbLf
                End If
            Next

            ' The undo group is submitted once, after the paste loop and the reconnection passes.
            mUserEdit.SubmitGroupToDbForUndoChanges()

            If Not String.IsNullOrWhiteSpace(lostSettingsMessage) Then
                EvvezoTaskDialog.EvvezoMsgBox("Some settings were lost when pasting the following. See Session Log for more details. " & vbLf & lostSettingsMessage, MsgBoxStyle.Information, "Settings lost during Pasting")

            End If

        Catch ex As Exception
            ' This outer handler covers the checks and setup. It reports with True, whereas the
            ' per-entity handler reports with False.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

        ' The model is marked changed and notified once per paste, even when some entities failed.
        ModelRepresented.ChangesMadeButNotSaved = True
        ' Runs even after the outer catch, so a partly failed paste still marks the model changed
        ' and notifies listeners.
        ModelRepresented.RaiseUserActionCompletedEvent(Me)

        ' After a cut, one paste resets the status to nothing, so PasteUnaccompanied refuses until
        ' a new copy is made.
        If fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftCut Then
            fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftNothing

            ' if cut from another model, then aggregate results (to avoid duplicates)
            If sourceModel IsNot ModelRepresented Then sourceModel.ChangesMadeButNotSaved = True : sourceModel.RaiseUserActionCompletedEvent(Me)

        End If

        ' Shared paste state is reset after every paste that gets past the scenario check, whether
        ' or not errors occurred.
        fMainForm.OverwriteOrCreateCopyStatus = OverwriteOrCreateCopyStates.Unspecified
        fMainForm.NodesMissingStepParentAfterPaste.Clear()
        fMainForm.PlannedChangesMissingNewParentOrStepAfterPaste.Clear()


        ' The source model's scenario-mapping flag is cleared here at the end of each paste.
        sourceModel.UseScenarioMappingForGUICopy = False
    End Sub


#End Region

#Region "Methods (context menus and actions)"

    Private Sub BaseModelContextMenuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles BaseModelContextMenuStrip.Opening

        Try
            ' Base items are enabled first, then the active view adjusts its own items. Any error
            ' is reported instead of escaping the menu event.
            SetBaseContextMenuStripEnabling()

            ActiveView.ViewSpecificContextMenu_Opening(sender, e)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Cut, Copy and Delete are enabled by default and turned off when nothing is selected.
    ''' </summary>
    Private Sub SetBaseContextMenuStripEnabling()
        Dim entities = GetSelectedEntities

        CutMenuItem.Enabled = True
        CopyMenuItem.Enabled = True
        DeleteMenuItem.Enabled = True

        ' The paste items depend only on whether the internal clipboard holds entities, not on the
        ' current selection.
        If fMainForm.EntitiesInClipboard.Any Then
            PasteMenuItem.Enabled = True
            PasteWithoutSubentitiesToolStripMenuItem.Enabled = True
            PasteFormatToolStripMenuItem.Enabled = True
        Else
            PasteMenuItem.Enabled = False
            PasteWithoutSubentitiesToolStripMenuItem.Enabled = False
            PasteFormatToolStripMenuItem.Enabled = False
        End If

        ' Sets the edit captions by selection size. No selection gives "Edit item", one entity
        ' gives "Edit 'Name'", and several give "Edit selected Nodes", using the first entity's
        ' type name.
        Select Case entities.Count
            Case 0
                EditItemsMenuItem.Text = "Edit item"
                EditItemsInTableMenuItem.Text = "Edit item using Table"

                CutMenuItem.Enabled = False
                CopyMenuItem.Enabled = False
                DeleteMenuItem.Enabled = False
            Case 1
                EditItemsMenuItem.Text = "Edit " & "'" & entities.First.Name & "'"
                EditItemsInTableMenuItem.Text = "Edit " & "'" & entities.First.Name & "'" & " using Table"

            Case Else
                EditItemsMenuItem.Text = "Edit selected " & entities.First.GetType.Name & "s"
                EditItemsInTableMenuItem.Text = "Edit selected " & entities.First.GetType.Name & "s" & " using Table"
        End Select

    End Sub

    Private Sub EditItemsMenuItem_Click(sender As Object, e As EventArgs) Handles EditItemsMenuItem.Click
        Try
            ' Passes the selection to the main form's editor. The table variant below differs only
            ' in the second argument, which is True there.
            fMainForm.GUIEditEntities(GetSelectedEntities(), False, False)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    Private Sub EditItemsInTableMenuItem_Click(sender As Object, e As EventArgs) Handles EditItemsInTableMenuItem.Click
        Try
            fMainForm.GUIEditEntities(GetSelectedEntities, True, False)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    Private Sub EditEntitiesMenuItem_Click(sender As Object, e As EventArgs) Handles EditWellsToolStripMenuItem.Click,
        EditCurbsToolStripMenuItem.Click, EditPlannedChangesToolStripMenuItem.Click


        Try
            'Shows the selection form for the entity type named by the menu item
            Dim EntityType As Type = Utilities.GetEntityTypeFromToolStripItemText(sender)
            If EntityType IsNot Nothing Then
                fMainForm.ShowSelectForm(EntityType, False, ActiveEntity)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try 'checks

    End Sub

    Private Sub AddNewEntityMenuItem_Click(sender As Object, e As EventArgs) Handles AddCategorizationMenuItem.Click, AddNetworkMenuItem.Click, AddHCFieldMenuItem.Click,
        AddReservoirMenuItem.Click, AddActivityGroup.Click, AddWorkSequenceMenuItem.Click,
        AddInterTankFlowMenuItem.Click, AddNodeMenuItem.Click, AddWellElementMenuItem.Click,
        AddPlannedChangeMenuItem.Click, AddCurbMenuItem.Click, AddReportingGroupMenuItem.Click,
        AddSpreadsheetCalculationMenuItem.Click, AddRecurrentPaymentMenuItem.Click, AddProductionInjectionLinkToolStripMenuItem.Click


        Try     'Calls GUI method to add a new entity of the type named by the menu item
            ' The same text-to-type lookup is used here. The new entity is created through the
            ' main form.
            Dim EntityType As Type = Utilities.GetEntityTypeFromToolStripItemText(sender)
            If EntityType IsNot Nothing Then
                fMainForm.GUIAddNewEntity(EntityType, Nothing, True)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try 'checks

    End Sub

    ''' <summary>
    ''' Each menu handler below wraps its command so that an exception is reported through
    ''' ErrorsFromGUI instead of escaping the click event.
    ''' </summary>
    Private Sub CutMenuItem_Click(sender As Object, e As EventArgs) Handles CutMenuItem.Click
        Try

            CutSelectedItems()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try 'checks
    End Sub

    Private Sub CopyMenuItem_Click(sender As Object, e As EventArgs) Handles CopyMenuItem.Click
        Try

            CopySelectedItems()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try 'checks
    End Sub

    Private Sub PasteMenuItem_Click(sender As Object, e As EventArgs) Handles PasteMenuItem.Click
        Try
            PasteFromClipboard()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try 'checks
    End Sub

    Private Sub PasteWithoutSubentitiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteWithoutSubentitiesToolStripMenuItem.Click
        Try

            PasteUnaccompanied()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub PasteFormatToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteFormatToolStripMenuItem.Click
        Try

            PasteEntityFormat()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    Private Sub DeleteMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteMenuItem.Click
        Try
            DeleteSelectedItems()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    Private Sub ViewForecastMenuItem_Click(sender As Object, e As EventArgs) Handles ViewForecastMenuItem.Click, ViewForecastHistoricalMenuItem.Click
        Try
            ' Shows the wait cursor during chart building. The Finally block restores the default
            ' cursor even when an error occurs.
            Dim cursorBackup As Cursor = Cursors.WaitCursor
            Utilities.SetMicePointers(cursorBackup)


            ' Both menu items share this handler. The sender tells whether historical profiles are
            ' added as well.
            If sender Is ViewForecastHistoricalMenuItem Then
                DisplayChartOfSelectedItems(GetSelectedEntities, True)
            Else
                DisplayChartOfSelectedItems(GetSelectedEntities, False)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        Finally
            Dim cursorBackup As Cursor = Cursors.Default
            Utilities.SetMicePointers(cursorBackup)

        End Try
    End Sub

    ''' <summary> Gets rates or cums from database and displays a chart for list of provided entities.</summary>
    ''' <param name="entitiesToPlot"></param>
    ''' <param name="IsHistoricalNeeded"></param>
    Private Sub DisplayChartOfSelectedItems(entitiesToPlot As List(Of EntityInModel), IsHistoricalNeeded As Boolean)

        Dim dbRun As DatabaseRun = ModelRepresented.DatabaseRunOpenedFrom
        Dim mfutureProfileChart As frmFutureProfileChart

        Dim FoundProfileToPlot As Boolean = False

        ' Nothing is plotted when the model has no database run or the selection is empty. In that
        ' case the warning below is shown.
        If dbRun IsNot Nothing AndAlso entitiesToPlot.Any Then

            mfutureProfileChart = New frmFutureProfileChart()


            ' The chart's entity type is taken from the first selected entity.
            mfutureProfileChart.SingleTypeOfEntities = entitiesToPlot.First.GetType

            ' The For Each loop casts each selected entity to EntityInModelWithForecastProfile as
            ' it iterates.
            For Each startEntity As EntityInModelWithForecastProfile In entitiesToPlot

                ' Uses Or rather than OrElse, so AddProfilesForOneEntity still runs for every
                ' entity after a profile has already been found.
                FoundProfileToPlot = FoundProfileToPlot Or mfutureProfileChart.AddProfilesForOneEntity(dbRun, startEntity.Name)

                If IsHistoricalNeeded Then
                    Dim historicalProfile As DatabaseProductionProfile
                    historicalProfile = startEntity.HistoricalProductionProfile
                    ' A historical profile is added only when it exists and has data. It marks the
                    ' chart as plottable without checking what the add call returns.
                    If historicalProfile IsNot Nothing AndAlso
                        historicalProfile.NoDataFound = False Then

                        FoundProfileToPlot = True
                        mfutureProfileChart.AddProfilesForOneEntity(historicalProfile)
                    End If
                End If

            Next

        End If

        If FoundProfileToPlot Then 'display chart
            mfutureProfileChart.ShowOnMainForm(fMainForm.ChartsDockPage)
        Else
            EvvezoTaskDialog.EvvezoMessageBox.Show("No profiles found For the requested chart.", "View Profiles Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub ViewForecastWithMenuItem_Click(sender As Object, e As EventArgs) Handles ViewForecastWithMenuItem.Click
        Try
            Dim cursorBackup As Cursor = Cursors.WaitCursor
            Utilities.SetMicePointers(cursorBackup)


            ' Opens the forecast selection with the sorted, de-duplicated names of the selected
            ' entities.
            fMainForm.ShowForecastSelectionForm(ModelRepresented, GetSortedNamesOfSelectedEntities())


        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        Finally
            Dim cursorBackup As Cursor = Cursors.Default
            Utilities.SetMicePointers(cursorBackup)

        End Try
    End Sub

    Private Sub ViewLowerForecastsMenuItem_Click(sender As Object, e As EventArgs) Handles ViewLowerForecastsMenuItem.Click
        Try
            Dim cursorBackup As Cursor = Cursors.WaitCursor
            Utilities.SetMicePointers(cursorBackup)

            ' Uses the single active entity rather than the whole selection, and plots the names
            ' of its first-generation sub-profiles.
            If Not IsNothing(ActiveEntity) Then
                Dim entitiesToPlot As New SortedSet(Of String)
                For Each curProf As EntityInModelWithForecastProfile In ActiveEntity.SubProfilesInFirstGeneration
                    entitiesToPlot.Add(curProf.Name)
                Next
                fMainForm.ShowForecastSelectionForm(ModelRepresented, entitiesToPlot)
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show("There is no active entity selected.", "View Profiles Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        Finally
            Dim cursorBackup As Cursor = Cursors.Default
            Utilities.SetMicePointers(cursorBackup)

        End Try
    End Sub

    Private Sub ViewFPRMenuItem_Click(sender As Object, e As EventArgs) Handles ViewFPRMenuItem.Click
        Try
            Dim cursorBackup As Cursor = Cursors.WaitCursor
            Utilities.SetMicePointers(cursorBackup)

            Dim dbRun As DatabaseRun = ModelRepresented.DatabaseRunOpenedFrom
            Dim entitiesToPlot As List(Of EntityInModel) = GetSelectedEntities
            Dim mFPRchart As frmFutureFPRChart = Nothing

            Dim FoundProfileToPlot As Boolean = False

            If dbRun IsNot Nothing AndAlso entitiesToPlot.Any Then

                mFPRchart = New frmFutureFPRChart()

                ' Metric units are switched on only when the model's Units string equals "Metric".
                If ModelRepresented.Units = "Metric" Then mFPRchart.IsMetricUnits = True

                For Each startEntity As EntityInModelWithForecastProfile In entitiesToPlot
                    ' Uses Or so flow-pressure curves are requested for every selected entity,
                    ' each at the first date.
                    FoundProfileToPlot = FoundProfileToPlot Or mFPRchart.AddFlowPressureCurvesForOneEntityAtFirstDate(dbRun _
                                        , startEntity.Name)

                Next

            End If
            If FoundProfileToPlot Then 'display chart
                mFPRchart.ShowOnMainForm(fMainForm.ChartsDockPage)
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show("No flow-pressure data found.", "View FPR chart failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        Finally
            Dim cursorBackup As Cursor = Cursors.Default
            Utilities.SetMicePointers(cursorBackup)

        End Try
    End Sub

    Private Sub ExportToExcelMenuItem_Click(sender As Object, e As EventArgs) Handles ExportToExcelMenuItem.Click
        Try

            ' The export dialog opens with the selected names preselected. It is modal, and the
            ' Using block disposes it afterwards.
            Using ResampleDataAndResultsForm As New ResampleDataAndResultsForm
                ResampleDataAndResultsForm.NamesToBeSelectedAtFormLoad = GetSortedNamesOfSelectedEntities()
                ResampleDataAndResultsForm.ShowDialog(Me)
            End Using

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub


    Private Sub ViewStochasticChartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewStochasticChartToolStripMenuItem.Click

        Try

            Dim FoundDistributionToPlot As Boolean
            Dim mFutureDistributionChart As New frmFutureDistributionChart()

            ' Entities that do not implement IEntityWithProbabilityDistribution become Nothing in
            ' the projection and are skipped.
            For Each iEntity As IEntityWithProbabilityDistribution In GetSelectedEntities.Select(Function(x) TryCast(x, IEntityWithProbabilityDistribution))
                If iEntity IsNot Nothing Then
                    FoundDistributionToPlot = FoundDistributionToPlot Or
                            mFutureDistributionChart.AddDistributionsForOneEntity(iEntity)
                End If
            Next

            ' The chart is shown only when at least one distribution was added. Otherwise nothing
            ' is shown and no message appears. Units are set before the chart is shown.
            If FoundDistributionToPlot Then 'display chart
                mFutureDistributionChart.IsMetricUnits = ModelRepresented.IsMetricUnits
                mFutureDistributionChart.ShowOnMainForm(fMainForm.ChartsDockPage)
            End If


        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

#End Region

End Class
