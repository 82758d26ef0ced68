''' <summary>
''' A modal base form that lists model entities supplied by a derived class's GetEntityList and lets
''' the user select some or all of them, delete them after confirmation, or pass them on for
''' editing. UpdateListBox refills the list and enables the action buttons only when entries exist.
''' It does nothing while the constructor runs, and Load first calls it only when the form has an
''' owner. ParentRun falls back to the application's active model and throws if there is none; the
''' filter properties read the active network, node and reservoir through it. OK copies the
''' selection into _selectedEntities, hides the form and hands that list to the main form, and
''' DialogResult tells the caller the outcome.
''' </summary>
Friend Class SelectEntityForm
    Inherits FutureBaseModalForm



    Private _parentRun As Model
    Private _selectedEntities As List(Of EntityInModel)
    ''' <summary>
    ''' True only while the constructor runs designer code, so UpdateListBox returns early during
    ''' that time.
    ''' </summary>
    Protected _initializing As Boolean = False
    ''' <summary>
    ''' When this is a Node, GetNodeOrWellForFilter uses it directly instead of asking the active
    ''' network.
    ''' </summary>
    Public CurrentActiveEntity As EntityInModel

    Private Sub SelectAllButton_Click(eventSender As Object, eventArgs As EventArgs) Handles SelectAllButton.Click
        Try


            Dim CheckIndex As Integer
            With EntitiesListBox
                ' BeginUpdate and EndUpdate hold back repainting while every row is selected one
                ' at a time.
                .BeginUpdate()
                For CheckIndex = 0 To .Items.Count - 1 Step 1
                    .SetSelected(CheckIndex, True)
                Next CheckIndex
                .EndUpdate()
            End With

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub Cancel_Button_Click(eventSender As Object, eventArgs As EventArgs) Handles Cancel_Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DeleteButton_Click(eventSender As Object, eventArgs As EventArgs) Handles DeleteButton.Click
        Try
            If EntitiesListBox.SelectedItems.Count = 0 Then
                EvvezoTaskDialog.EvvezoMessageBox.Show("You need to select one or more items to be deleted.", "Delete Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim warningStatus As MessageBoxIcon
                ' The icon is chosen from the first selected item only: a Categorisation there
                ' raises the prompt to an error icon, whatever the other items are.
                If TypeOf CType(EntitiesListBox.SelectedItems(0), EntityInModel) Is Categorisation Then
                    warningStatus = MessageBoxIcon.Error
                Else
                    warningStatus = MessageBoxIcon.Exclamation
                End If
                ' One item gives a prompt naming it; several give a count, such as "the 3 items
                ' selected". Button2 makes No the default answer.
                If EntitiesListBox.SelectedItems.Count = 1 Then
                    If EvvezoTaskDialog.EvvezoMessageBox.Show("Do you wish to delete '" & CType(EntitiesListBox.SelectedItems(0), EntityInModel).Name & "'?", "Confirm Delete", MessageBoxButtons.YesNo, warningStatus, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        Exit Sub
                    End If
                ElseIf EvvezoTaskDialog.EvvezoMessageBox.Show("Do you wish to delete the " & EntitiesListBox.SelectedItems.Count & " items selected?", "Confirm Delete", MessageBoxButtons.YesNo, warningStatus, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    Exit Sub
                End If

                ' Each confirmed entity is deleted with a Nothing argument. The list is then
                ' rebuilt from GetEntityList, and the model is told that a user action finished.
                For Each Ent As EntityInModel In EntitiesListBox.SelectedItems
                    Ent.Delete(Nothing)
                Next Ent
                UpdateListBox()
                ParentRun.RaiseUserActionCompletedEvent(Me)
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking the list runs this too. An empty list does nothing. With no selection, No
    ''' closes with Cancel, while Yes sets None and returns so the form stays open.
    ''' </summary>
    Private Sub OKButton_Click(eventSender As Object, eventArgs As EventArgs) Handles OKButton.Click, EntitiesListBox.DoubleClick
        Try
            If EntitiesListBox.Items.Count = 0 Then
            Else
                If EntitiesListBox.SelectedItems.Count = 0 Then
                    If EvvezoTaskDialog.EvvezoMessageBox.Show("You have not selected any items. Do you want to select some items for editing?", "No items selected", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        Me.DialogResult = DialogResult.Cancel
                        Me.Close()
                        Exit Sub
                    Else
                        Me.DialogResult = DialogResult.None
                        Exit Sub
                    End If
                End If

                ' Cleared first so an earlier selection does not carry over. EntityType reads the
                ' first element of this list.
                Me._selectedEntities.Clear()

                For Each Ent As EntityInModel In EntitiesListBox.SelectedItems
                    _selectedEntities.Add(Ent)
                Next Ent

                ' The form is hidden, not closed, before editing. OK is set only if
                ' GUIEditEntities returns without throwing; the Catch sets None instead.
                Me.Hide()
                fMainForm.GUIEditEntities(_selectedEntities, EditTableOption.Checked, False)
                Me.DialogResult = DialogResult.OK 'So that a calling form will know whether changes have been made
            End If
        Catch ex As Exception
            Me.DialogResult = DialogResult.None
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Protected Property ParentRun As Model

        Get
            ' The setter's value wins; otherwise the application's active model is cached on first
            ' read, when one exists.
            If Me._parentRun Is Nothing AndAlso FutureApp IsNot Nothing AndAlso FutureApp.ActiveModel IsNot Nothing Then
                Me._parentRun = FutureApp.ActiveModel
            End If

            If Me._parentRun Is Nothing Then Throw New ApplicationException("Select Form has no active Run.")
            Return Me._parentRun
        End Get
        Set(value As Model)
            Me._parentRun = value
        End Set
    End Property
    Protected ReadOnly Property GetNodeForFilter As Node
        Get
            Dim inodeRet As Node = Me.GetNodeOrWellForFilter
            ' When the chosen node reports NodeTypeIsBase, its parent node is returned instead.
            If inodeRet.NodeTypeIsBase Then
                inodeRet = inodeRet.ParentNode
            End If
            Return inodeRet
        End Get
    End Property
    Protected ReadOnly Property GetNodeOrWellForFilter As Node
        Get
            Dim inodeRet As Node
            If TypeOf Me.CurrentActiveEntity Is Node Then
                inodeRet = CType(Me.CurrentActiveEntity, Node)
            Else
                ' Without an active node entity, the network's active node is used, falling back
                ' to its head node.
                Dim network As Network = Me.ParentRun.ActiveNetwork
                inodeRet = network.ActiveNode
                If inodeRet Is Nothing Then inodeRet = network.HeadNode
            End If
            Return inodeRet
        End Get
    End Property

    Protected ReadOnly Property GetReservoirForFilter As Reservoir
        Get
            Return Me.ParentRun.MyReservoirsContainer.ActiveReservoir
        End Get
    End Property

    Protected ReadOnly Property EntityType As Type
        Get
            ' Gives the type of the first selected entity, or EntityInModel before any selection
            ' has been stored.
            If Me._selectedEntities.Count > 0 Then
                Return Me._selectedEntities(0).GetType()
            Else
                Return GetType(EntityInModel)
            End If
        End Get
    End Property

    Protected Overridable Function GetEntityList() As List(Of EntityInModel)
        ' Derived forms must supply the entities. Because this base version throws, UpdateListBox
        ' fails on a form that does not override it.
        Throw New NotSupportedException("Function GetEntityList should be overridden by derived class.")
    End Function
    ''' <summary>
    ''' Empty hook that Load calls before the list is filled.
    ''' </summary>
    Protected Overridable Sub UpdateLabels()

    End Sub

    Protected Sub UpdateListBox()
        If Me._initializing Then Exit Sub
        Dim lstEntities As List(Of EntityInModel) = Me.GetEntityList()
        Dim bEntitiesExist As Boolean
        With Me.EntitiesListBox
            .BeginUpdate()
            .Items.Clear()
            .Items.AddRange(lstEntities.ToArray)
            .EndUpdate()
        End With
        ' Delete, Select All and OK are enabled only when the list has at least one entry.
        bEntitiesExist = Me.EntitiesListBox.Items.Count > 0
        Me.DeleteButton.Enabled = bEntitiesExist
        Me.SelectAllButton.Enabled = bEntitiesExist
        Me.OKButton.Enabled = bEntitiesExist
    End Sub
    Public Sub New()
        MyBase.New()


        ' This call is required by the designer.
        Me._initializing = True
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ' On Mono the button's result would close the dialog before OKButton_Click could keep it open (see EditRunEntityForm.New).
        If Type.GetType("Mono.Runtime") IsNot Nothing Then OKButton.DialogResult = DialogResult.None
        ' Add any initialization after the InitializeComponent() call.
        _initializing = False
        Me._selectedEntities = New List(Of EntityInModel)
    End Sub

    Private Sub SelectEntityForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The minimum height grows by the panel's vertical offset. For example, a minimum
            ' height of 200 with the panel at Y=40 becomes 240.
            Me.MinimumSize = New Size(Me.MinimumSize.Width, Me.MinimumSize.Height + ParentControlsPanel.Location.Y)
            ' Without an owner, the labels and the list stay unfilled on load.
            If Me.Owner IsNot Nothing Then
                Me.UpdateLabels()
                Me.UpdateListBox()
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
End Class
