' Implements the main form's handlers for creating, importing, reporting on and editing model
' entities. Report clicks resolve a database run, either from the active model or from a file and
' run the user picks, then map the clicked item to a report type and fluid for a ReportViewer.
' Most import and management buttons open a modal form inside Using so it is disposed on close;
' the curb import form is instead held in a field between clicks. GUIAddNewEntity builds each
' entity type with a count-based default name and a parent taken from the active network.
' FindOrCreateEntityInModel and the map routines reuse it or follow its pattern, and every handler
' sends exceptions to ErrorsFromGUI.
Option Explicit On

Imports System.IO
Imports FUTURE_GENERAL_CLASSES

Imports FutureSerialisedXMLSaveLoad
Imports EvvezoTaskDialog

Partial Public Class frmMainV2

#Region "Toolstrip events"

    ''' <summary>
    ''' This handler is wired to the two report buttons, the two by-well buttons and the by-well,
    ''' by-reservoir and by-field items of the two reserves report menus.
    ''' </summary>
    Private Sub ReservesReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImpactOfActivityReportToolStripButton.Click, PaymentsReportToolStripButton.Click, GasReservesByWellButton.Click, OilReservesByWellButton.Click,
        OilReservesByWellToolStripMenuItem.Click, OilReservesByReservoirToolStripMenuItem.Click, OilReservesByFieldToolStripMenuItem.Click, GasReservesByWellToolStripMenuItem.Click, GasReservesByReservoirToolStripMenuItem.Click, GasReservesByFieldToolStripMenuItem.Click
        Try
            'This procedure generates an Excel report on reserves
            If m_Initialising Then Exit Sub
            ' ReportTypeToCreate and Fluid are set only by the sender chain below; for the
            ' payments and activity-impact buttons Fluid is never assigned and so keeps its enum
            ' default value.
            Dim ReportTypeToCreate As ReportViewer.ReportTypes
            Dim Fluid As ReportViewer.DisplayFluids
            Dim xDatabaseRun As DatabaseRun = Nothing
            ' The active model's run is used only when both the active model and its value indexed
            ' with False are set; otherwise the user picks a database file and then a run inside
            ' it.
            If FutureApp.ActiveModel IsNot Nothing AndAlso FutureApp.ActiveModel(False) IsNot Nothing Then
                xDatabaseRun = FutureApp.ActiveModel(False)
            Else
                Dim xDb As FUTUREDatabase = Nothing
                Using OFD As New FutureOpenFileDialog
                    OFD.OFD.Title = "Specify database"
                    ' A cancelled dialog or a blank file name ends the handler before any database
                    ' is opened.
                    If OFD.OFD.ShowDialog(fMainForm) = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(OFD.OFD.FileName) Then
                        xDb = FutureApp.FutureDatabaseFromAddress(OFD.OFD.FileName)
                    Else
                        Exit Sub
                    End If
                End Using
                If xDb Is Nothing Then
                    Exit Sub
                End If

                ' The run picker returns the run's long name; a blank result leaves xDatabaseRun
                ' as Nothing, so the check after this block exits quietly.
                Dim xrun As String = FileUtilities.ShowOpenDBItemDialog(xDb, FUTUREDatabase.RecentFolderTypes.OpenRun, EvvezoBrowser.TypesToOpen.Models)

                If Not String.IsNullOrWhiteSpace(xrun) Then
                    xDatabaseRun = xDb.DatabaseRunFromLongName(xrun)
                End If

            End If
            If xDatabaseRun Is Nothing Then Exit Sub

            ' The wait cursor is set on the form and through SetMicePointers, and both are put
            ' back to Default once the report is built.
            Me.Cursor = Cursors.WaitCursor : SetMicePointers(Cursors.WaitCursor)

            ' The reserves text is the default; only the payments and activity-impact branches
            ' replace it.
            Dim StatusText As String = "Generating reserves report..."

            ' Senders are told apart by reference. For example,
            ' GasReservesByFieldToolStripMenuItem gives ByField with Gas, while
            ' OilReservesByWellButton and OilReservesByWellToolStripMenuItem match no test and
            ' take the Else branch, giving ByWell with Oil.
            If sender Is PaymentsReportToolStripButton Then
                ReportTypeToCreate = ReportViewer.ReportTypes.Payments
                StatusText = "Generating report of payments made..."
            ElseIf sender Is ImpactOfActivityReportToolStripButton Then
                ReportTypeToCreate = ReportViewer.ReportTypes.ActivityImpacts
                StatusText = "Generating report of initial impact of activities..."
            ElseIf sender Is OilReservesByReservoirToolStripMenuItem Then
                ReportTypeToCreate = ReportViewer.ReportTypes.ByReservoir
                Fluid = ReportViewer.DisplayFluids.Oil
            ElseIf sender Is GasReservesByReservoirToolStripMenuItem Then
                ReportTypeToCreate = ReportViewer.ReportTypes.ByReservoir
                Fluid = ReportViewer.DisplayFluids.Gas
            ElseIf sender Is OilReservesByFieldToolStripMenuItem Then
                ReportTypeToCreate = ReportViewer.ReportTypes.ByField
                Fluid = ReportViewer.DisplayFluids.Oil
            ElseIf sender Is GasReservesByFieldToolStripMenuItem Then
                ReportTypeToCreate = ReportViewer.ReportTypes.ByField
                Fluid = ReportViewer.DisplayFluids.Gas
            ElseIf sender Is GasReservesByWellToolStripMenuItem OrElse sender Is GasReservesByWellButton Then
                ReportTypeToCreate = ReportViewer.ReportTypes.ByWell
                Fluid = ReportViewer.DisplayFluids.Gas
            Else
                ReportTypeToCreate = ReportViewer.ReportTypes.ByWell
                Fluid = ReportViewer.DisplayFluids.Oil
            End If

            UpdateStatusBarText(StatusText)
            Dim NewReportViewer As New ReportViewer(xDatabaseRun, Fluid, ReportTypeToCreate)

            ' The report is rendered and docked in ReportsDockPage only when the viewer reports
            ' data present; otherwise no window appears and the handler just restores the cursor
            ' and status.
            If NewReportViewer.IsDataPresent Then
                NewReportViewer.UpdateDisplayedReport()

                NewReportViewer.ShowOnMainForm(ReportsDockPage)
            End If

            Me.Cursor = Cursors.Default : SetMicePointers(Cursors.Default)
            UpdateStatusBarText("Ready")

        Catch ex As Exception
            ' Errors reset the status bar text before ErrorsFromGUI reports the exception.
            UpdateStatusBarText("Ready")
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub CreateFromExcelWellsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateFromExcelWellsToolStripMenuItem.Click
        Try
            ' Each import form is created per click and disposed by Using when its dialog closes,
            ' so no state carries over between clicks.
            Using xCreateWells As New CreateWellsFromExcel

                xCreateWells.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub CreateFromExcelActivityGroupsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateFromExcelActivityGroupsToolStripMenuItem.Click
        Try
            Using xCreateActivityGroups As New CreateActivityGroupsFromExcel

                xCreateActivityGroups.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub CreateFromExcelCategoryMembershipToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateFromExcelCategoryMembershipToolStripMenuItem.Click
        Try
            Using xCategoryAssign As New CategoryMembershipFromExcel
                xCategoryAssign.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub CreateFromExcelCurbsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateFromExcelCurbsToolStripMenuItem.Click
        Try
            ' The curb import form lives in m_CreateCurbsFromExcelForm and is reused across
            ' clicks. A WinForms modal dialog is hidden, not disposed, when it closes, so its
            ' contents are kept for the next click.
            If m_CreateCurbsFromExcelForm Is Nothing Then
                m_CreateCurbsFromExcelForm = New CreateCurbsFromExcel
            End If
            m_CreateCurbsFromExcelForm.ShowDialog(Me)
            ' Only a Cancel result disposes and clears the form, so the next click builds a fresh
            ' one; any other result keeps the same instance.
            If m_CreateCurbsFromExcelForm.DialogResult = DialogResult.Cancel Then
                m_CreateCurbsFromExcelForm.Dispose()
                m_CreateCurbsFromExcelForm = Nothing
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub CreateFromExcelPlannedChangesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateFromExcelPlannedChangesToolStripMenuItem.Click
        Try
            Using xCreatePlannedChanges As New CreatePlannedChangesFromExcel

                xCreatePlannedChanges.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub CreateFromExcelOtherEntitiesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateFromExcelReservoirsToolStripMenuItem.Click, CreateFromExcelHCFieldsToolStripMenuItem.Click, CreateFromExcelProjectsToolStripMenuItem.Click, CreateFromExcelNodesToolStripMenuItem.Click
        Try
            ' One form serves reservoirs, fields, projects and nodes; the handled menu item picks
            ' the entity type, which is preselected in the form's combo box before the dialog
            ' opens.
            Using xCreateOtherEntities As New CreateOtherEntitiesFromExcel
                Dim EntityType As String
                ' The strings must match the combo box items exactly. The Else branch uses
                ' "Project" for any sender not listed.
                If sender Is CreateFromExcelReservoirsToolStripMenuItem Then
                    EntityType = "Reservoir"
                ElseIf sender Is CreateFromExcelHCFieldsToolStripMenuItem Then
                    EntityType = "Field"
                ElseIf sender Is CreateFromExcelProjectsToolStripMenuItem Then
                    EntityType = "Project"
                ElseIf sender Is CreateFromExcelNodesToolStripMenuItem Then
                    EntityType = "Node"
                Else
                    EntityType = "Project"
                End If
                xCreateOtherEntities.EntityTypeComboBox.SelectedItem = EntityType
                xCreateOtherEntities.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub WellTestFromDatabaseToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles WellTestFromDatabaseToolStripButton.Click
        Try
            Using xLoadWellTest As New LoadWellTestData
                xLoadWellTest.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub WelltestFromExcelToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles WelltestFromExcelToolStripButton.Click
        Try

            ' The active model is passed to the form's constructor, as with the projects,
            ' scenarios and forecasts forms below.
            Using xLoadWellTestFromexcel As New LoadWellTestFromExcelForm(FutureApp.ActiveModel)
                xLoadWellTestFromexcel.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub CompareNamesInOpenModelsToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles CompareNamesInOpenModelsToolStripButton.Click
        Try
            Using xReconcileWells As New ReconcileWells
                xReconcileWells.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub AssignToProjectToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles AssignToProjectToolStripButton.Click
        Try
            ' The assignment form needs at least one project, so an empty project list shows an
            ' information message and the form is not opened.
            Dim xModel As Model = GetActiveModel(False)
            If xModel.Projects.Count = 0 Then
                EvvezoTaskDialog.ShowInformationMessage(Me, "No projects found. Edit project list first.", "", "Add Wells and Planned Changes to Projects", "")
                Exit Sub
            End If
            Using xAssignWellsAndModsToProjectsForm As New AssignWellsAndModsToProjectsForm(xModel)
                xAssignWellsAndModsToProjectsForm.ShowDialog(Me)
            End Using
        Catch ex As IndexOutOfRangeException
            'Leave it - the user hasn't fininshed selecting wells yet - which is fair enough
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub ProjectsToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles ProjectsToolStripButton.Click
        Try
            Using xProjectsForm As New EditProjectsListForm(FutureApp.ActiveModel)

                xProjectsForm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub
    Private Sub ScenariosToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles ScenariosToolStripButton.Click
        Try
            Using xForm As New ScenariosForm(FutureApp.ActiveModel)

                xForm.ShowDialog(Me)

            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Friend Sub RefreshMenuItemsAndToolstrips()

    End Sub
    ''' <summary>
    ''' The name is built lazily: a blank cached value makes the getter rebuild it through
    ''' UpdateSoftwareName before returning it.
    ''' </summary>
    Private ReadOnly Property SoftwareName As String
        Get
            If String.IsNullOrWhiteSpace(m_SoftwareName) Then UpdateSoftwareName()
            Return m_SoftwareName
        End Get


    End Property
    ''' <summary>
    ''' Starts from the product name in the application's assembly info and appends the licence
    ''' level only for Community or Professional. For example, a Professional licence gives
    ''' "&lt;product&gt; (Professional)", while any other level, or no FutureApp, leaves the bare
    ''' product name.
    ''' </summary>
    Private Sub UpdateSoftwareName()
        m_SoftwareName = My.Application.Info.ProductName
        If FutureApp IsNot Nothing AndAlso (FutureApp.LicenceLevelHeld = FUTUREApplication.LicenceLevels.Community Or FutureApp.LicenceLevelHeld = FUTUREApplication.LicenceLevels.Professional) Then
            m_SoftwareName &= " (" & FutureApp.LicenceLevelHeld.ToString & ")"
        End If

    End Sub
    ''' <summary>
    ''' Runs only on the UI thread; a call from another thread does nothing at all, because nothing
    ''' is marshalled.
    ''' </summary>
    Friend Sub RefreshFormHeader(Optional IsLicenseChanged As Boolean = False)
        If Not Me.InvokeRequired Then
            ' Clearing the cache after a licence change makes the SoftwareName read below rebuild
            ' the name with the new level.
            If IsLicenseChanged Then
                m_SoftwareName = ""
            End If
            ' With no active docked control the title is just the software name.
            Dim ActiveControl As FutureGUIDockableControl = ActiveDockedControl
            If ActiveControl Is Nothing Then
                Me.Text = SoftwareName
                Exit Sub
            End If

            Dim xText As String = ""
            ' A control that is not a model view, or a model view whose model indexed with True is
            ' Nothing, shows its own Text before the software name.
            Dim xModelGUI As ModelMainGUIControl = TryCast(ActiveControl, ModelMainGUIControl)
            If xModelGUI Is Nothing Then
                xText = ActiveControl.Text
            Else
                Dim xModel As Model = xModelGUI.ModelRepresented
                If xModel(True) Is Nothing Then
                    xText = ActiveControl.Text
                Else
                    ' For example, a model named "Base case" stored in a database file "fields.db"
                    ' gives the title "Base case (in fields.db) - " followed by the software name.
                    xText = xModel.LongName & " (in " & IO.Path.GetFileName(xModel.Database.Address) & ")"
                End If
            End If

            Me.Text = xText & " - " & SoftwareName

        End If

    End Sub

    Private Sub ForecastToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles ForecastsToolStripButton.Click
        Try
            Using xForm As New ForecastsForm(FutureApp.ActiveModel)
                xForm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub ResetApprovalsToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles ResetApprovalsToolStripButton.Click
        Try
            ' Nothing happens when there is no active model.
            Dim xModel As Model = FutureApp.ActiveModel
            If xModel Is Nothing Then Exit Sub
            Dim NWellsSH, NWellsAp, NWellsEn, NNodesSH, NNodesAp, NNodesEn, NCurbsSH, NCurbsAp, NCurbsEn, NPlannedChagesSH, NPlannedChagesAp, NPlannedChagesEn As Integer
            Dim CurMsg As String = ""
            ' Counts are collected for four entity kinds (wells, nodes, curbs, planned changes) in
            ' three states (Endorsed, Approved, Submitted), twelve numbers in all.
            NWellsEn = xModel.WellCountByApprovalStatus(EntityInModel.ApprovalStates.Endorsed)
            NWellsAp = xModel.WellCountByApprovalStatus(EntityInModel.ApprovalStates.Approved)
            NWellsSH = xModel.WellCountByApprovalStatus(EntityInModel.ApprovalStates.Submitted)
            NNodesEn = xModel.NodeCountByApprovalStatus(EntityInModel.ApprovalStates.Endorsed)
            NNodesAp = xModel.NodeCountByApprovalStatus(EntityInModel.ApprovalStates.Approved)
            NNodesSH = xModel.NodeCountByApprovalStatus(EntityInModel.ApprovalStates.Submitted)
            NCurbsEn = xModel.CurbCountByApprovalStatus(EntityInModel.ApprovalStates.Endorsed)
            NCurbsAp = xModel.CurbCountByApprovalStatus(EntityInModel.ApprovalStates.Approved)
            NCurbsSH = xModel.CurbCountByApprovalStatus(EntityInModel.ApprovalStates.Submitted)
            NPlannedChagesEn = xModel.PlannedChangeCountByApprovalStatus(EntityInModel.ApprovalStates.Endorsed)
            NPlannedChagesAp = xModel.PlannedChangeCountByApprovalStatus(EntityInModel.ApprovalStates.Approved)
            NPlannedChagesSH = xModel.PlannedChangeCountByApprovalStatus(EntityInModel.ApprovalStates.Submitted)
            ' Only when all twelve counts are zero is the "already Working" message set; the
            ' resulting non-empty CurMsg then takes the information branch instead of the
            ' confirmation.
            If NWellsSH + NWellsAp + NWellsEn + NNodesSH + NNodesAp + NNodesEn + NCurbsSH + NCurbsAp + NCurbsEn + NPlannedChagesSH + NPlannedChagesAp + NPlannedChagesEn = 0 Then
                CurMsg = "All Entities are already set to Working level"
            End If
            ' The string comparison is True for any non-empty CurMsg.
            If CurMsg > "" Then
                EvvezoMessageBox.Show(CurMsg, "Reset Approval Level", MessageBoxButtons.OK)
            Else
                Dim MsgOut As String
                ' Each of the twelve counts goes on its own line, indented by a tab character
                ' (Convert.ToChar(9)), including counts of zero.
                MsgOut = "Do you wish to reset the following approvals:" & Environment.NewLine &
                    Convert.ToChar(9) & NWellsSH.ToString & " Well(s) Submitted" & Environment.NewLine &
                    Convert.ToChar(9) & NWellsAp.ToString & " Well(s) Approved" & Environment.NewLine &
                    Convert.ToChar(9) & NWellsEn.ToString & " Well(s) Endorsed" & Environment.NewLine &
                    Convert.ToChar(9) & NNodesSH.ToString & " Node(s) Submitted" & Environment.NewLine &
                    Convert.ToChar(9) & NNodesAp.ToString & " Node(s) Approved" & Environment.NewLine &
                    Convert.ToChar(9) & NNodesEn.ToString & " Node(s) Endorsed" & Environment.NewLine &
                    Convert.ToChar(9) & NCurbsSH.ToString & " Curb(s) Submitted" & Environment.NewLine &
                    Convert.ToChar(9) & NCurbsAp.ToString & " Curb(s) Approved" & Environment.NewLine &
                    Convert.ToChar(9) & NCurbsEn.ToString & " Curb(s) Endorsed" & Environment.NewLine &
                    Convert.ToChar(9) & NPlannedChagesSH.ToString & " PlannedChange(s) Submitted" & Environment.NewLine &
                    Convert.ToChar(9) & NPlannedChagesAp.ToString & " PlannedChange(s) Approved" & Environment.NewLine &
                    Convert.ToChar(9) & NPlannedChagesEn.ToString & " PlannedChange(s) Endorsed"

                ' The reset runs only on Yes. The user-action-completed event is raised afterwards
                ' with this form as the source.
                If EvvezoMessageBox.Show(MsgOut, "Confirm Reset Approved Entities to Working", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    xModel.ResetAllApprovalsToWorking()
                    xModel.RaiseUserActionCompletedEvent(Me)
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try


    End Sub


#End Region

#Region "Public routines"
    Private Sub AddEntityToolStrip_Click(sender As Object, e As EventArgs) Handles AddNewProductionInjectionLinkToolStripMenuItem.Click, AddNewWellElementToolStripMenuItem.Click, AddNewNodeToolStripMenuItem.Click, AddNewReservoirToolStripMenuItem.Click, AddNewCategorizationToolStripMenuItem.Click, AddNewActivityGroupToolStripMenuItem.Click, AddNewReportingGroupToolStripMenuItem.Click, AddNewHCFieldToolStripMenuItem.Click, AddNewInterTankFlowToolStripMenuItem.Click, AddNewNetworkToolStripMenuItem.Click, AddNewPlannedChangeToolStripMenuItem.Click, AddNewCurbToolStripMenuItem.Click, AddNewWorkSequenceToolStripMenuItem.Click, AddNewRecurrentPaymentToolStripMenuItem.Click, AddNewSpreadsheetCalculationToolStripMenuItem.Click
        Try
            ' The clicked menu item is mapped to an entity Type; items that map to no type
            ' (Nothing) are ignored.
            Dim xEntityType As Type = GetEntityTypeFromToolStripItemText(sender)
            If xEntityType IsNot Nothing Then
                GUIAddNewEntity(xEntityType)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Trys to find an Entity with the given name in the model, and of the given type. If found, will return the entity and Fals for the second item on the tuple,
    ''' otherwise creates it, giving it the required name, and returns it (and True for the second item on the tuple)
    ''' </summary>
    ''' <param name="entityName"></param>
    ''' <param name="entityType"></param>
    ''' <param name="targetModel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindOrCreateEntityInModel(entityName As String, entityType As Type, targetModel As Model, groupEdit As UserEdit) As (EntityInModel, Boolean)
        ' The lookup matches both name and type; the third argument is passed as False.
        Dim newEntity As EntityInModel = targetModel.EntityFoundFromNameAndType(entityName, entityType, False)
        Dim flag As Boolean
        If newEntity Is Nothing Then
            ' Creation goes through GUIAddNewEntity with showEditForm False, so no edit form
            ' opens. The generated default name, such as "Reservoir_4", is then replaced by the
            ' requested name.
            newEntity = fMainForm.GUIAddNewEntity(entityType, targetModel, False)
            'Rename it 
            newEntity.Name = entityName
            ' Without a group edit, the new entity gets its own UserEdit, which is submitted for
            ' undo at once. With a group edit, the UserEdit is attached to the group and
            ' submission is left to the group's owner.
            If groupEdit Is Nothing Then
                Dim NewUE As New UserEdit(newEntity) With {.NewlyCreatedEntityFlag = True}
                NewUE.SubmitGroupToDbForUndoChanges()
            Else
                Dim NewUE As New UserEdit(newEntity, groupEdit) With {.NewlyCreatedEntityFlag = True}
            End If
            ' The Boolean in the returned tuple is True only when this call created the entity, so
            ' callers can tell new entities from found ones.
            flag = True
        Else
            flag = False
        End If
        Return (newEntity, flag)
    End Function
    Public Function GUIAddNewEntity(EntityType As Type, Optional xModel As Model = Nothing, Optional showEditForm As Boolean = True) As EntityInModel
        ' Falls back to the active model and returns Nothing when there is none. The second If
        ' sits inside the first If's Then part, so it is checked only when no model was passed.
        If xModel Is Nothing Then xModel = FutureApp.ActiveModel : If xModel Is Nothing Then Return Nothing

        Dim NewName As String
        Dim xEntity As EntityInModel

        ' Every branch proposes a name from a prefix and the current count plus one, for example
        ' Network_3 when two networks exist. It then calls xModel.NameCheck with that name before
        ' the constructor receives NewName.
        If EntityType Is GetType(Network) Then
            NewName = "Network_" & (xModel.Networks.Count + 1).ToString
            xModel.NameCheck(NewName)

            ' New networks are always created as production networks, and CreateHeadNode gives
            ' each one a head node straight away.
            Dim NewNetwork As New Network(xModel, NewName, Network.NetworkTypeList.ftProduction)

            NewNetwork.CreateHeadNode()
            xEntity = NewNetwork
        ElseIf EntityType Is GetType(Node) Then
            Dim xNetwork As Network = xModel.ActiveNetwork
            ' The node count comes from the active network only, not the whole model, so the
            ' proposed number can repeat across networks.
            NewName = "NewNode_" & (xNetwork.Nodes.Count + 1).ToString
            xModel.NameCheck(NewName)

            Dim NewNode As New Node(xModel, NewName, True)
            ' The parent is the active node when it is not a base-type node, else the network's
            ' head node. A network without a head node takes the new node as its head instead of
            ' giving it a parent.
            If xNetwork.ActiveNode IsNot Nothing AndAlso Not xNetwork.ActiveNode.NodeTypeIsBase Then
                NewNode.ParentNode = xNetwork.ActiveNode
            ElseIf xNetwork.HeadNode IsNot Nothing Then
                NewNode.ParentNode = xNetwork.HeadNode
            Else
                xNetwork.SetHeadNode(NewNode)
            End If
            xEntity = NewNode
        ElseIf EntityType Is GetType(Reservoir) Then
            NewName = "Reservoir_" & (xModel.Reservoirs.Count + 1).ToString
            xModel.NameCheck(NewName)

            Dim NewReservoir As New Reservoir(xModel, NewName)
            ' A reservoir edit form that already exists is reset to its first tab.
            If _EditReservoirForm IsNot Nothing Then _EditReservoirForm.SSTab1.SelectedIndex = 0
            xEntity = NewReservoir


        ElseIf EntityType Is GetType(Well) Then
            Dim xReservoir As Reservoir = xModel.ActiveReservoir
            Dim xNode As Node
            ' The well's node follows the same rule as for nodes: the active node unless it is a
            ' base-type node, else the head node. The well is placed in the model's active
            ' reservoir.
            If Not xModel.ActiveNetwork.ActiveNode Is Nothing AndAlso Not xModel.ActiveNetwork.ActiveNode.NodeTypeIsBase Then
                xNode = xModel.ActiveNetwork.ActiveNode
            Else
                xNode = xModel.ActiveNetwork.HeadNode
            End If
            ' Wells are numbered from WellElements() of the whole model, for example NewWell_11
            ' when ten well elements exist.
            NewName = "NewWell_" & (xModel.WellElements().Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewWell As New Well(xNode, xReservoir, NewName)
            ' The well edit form is reset to its first tab. Mono gives a closed dialog no window, and there a
            ' change of index leaves the page shown last visible over every tab, so that page is hidden first.
            If _EditWellForm IsNot Nothing AndAlso Not _EditWellForm.IsDisposed Then _EditWellForm.SSTab1.SelectedTab.Hide() : _EditWellForm.SSTab1.SelectedIndex = 0 : _EditWellForm.SSTab1.SelectedTab.Show()
            xEntity = NewWell
        ElseIf EntityType Is GetType(PlannedChange) Then
            ' This prefix ends in a space, giving names such as "Facilities mod 4".
            NewName = "Facilities mod " & (xModel.PlannedChanges.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewPlannedChange As New PlannedChange(xModel, NewName)
            ' Planned changes and curbs start out attached to whatever node or well element is
            ' active in the active network.
            NewPlannedChange.EntityForModification = xModel.ActiveNetwork.ActiveNodeOrWellElement
            xEntity = NewPlannedChange
        ElseIf EntityType Is GetType(RecurrentPayment) Then
            NewName = "OpexElement_" & (xModel.RecurrentPayments.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewRecurrentPayment As New RecurrentPayment(xModel, NewName)
            ' Recurrent payments take the active node of the active network as their parent.
            NewRecurrentPayment.ParentNode = xModel.ActiveNetwork.ActiveNode
            xEntity = NewRecurrentPayment
        ElseIf EntityType Is GetType(Curb) Then
            NewName = "Curb_" & (xModel.Curbs.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewDCAP As New Curb(xModel, NewName)
            NewDCAP.EntityForModification = xModel.ActiveNetwork.ActiveNodeOrWellElement
            xEntity = NewDCAP
        ElseIf EntityType Is GetType(WorkSequence) Then
            ' This prefix has no separator, so with two work sequences the proposed name is "Work
            ' sequence3".
            NewName = "Work sequence" & (xModel.WorkSequences.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewWorkSequence As New WorkSequence(xModel, NewName, True)
            xEntity = NewWorkSequence
        ElseIf EntityType Is GetType(ReportingGroup) Then
            NewName = "ReportingGroup_" & (xModel.ReportingGroups.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewGroup As New ReportingGroup(xModel, NewName)
            xEntity = NewGroup
        ElseIf EntityType Is GetType(HCField) Then
            NewName = "Field_" & (xModel.HCFields.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewField As New HCField(xModel, NewName)
            xEntity = NewField
        ElseIf EntityType Is GetType(SpreadsheetCalculation) Then
            NewName = "Calculation_" & (xModel.SpreadsheetCalculations.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewCalculation As New SpreadsheetCalculation(xModel, NewName)
            xEntity = NewCalculation
        ElseIf EntityType Is GetType(Categorisation) Then
            NewName = "Categorisation_" & (xModel.Categorisations.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewCategorisation As New Categorisation(xModel, NewName)
            xEntity = NewCategorisation
        ElseIf EntityType Is GetType(ActivityGroup) Then
            NewName = "ActivityGroup_" & (xModel.ActivityGroups.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewActivityGroup As New ActivityGroup(xModel, NewName)
            xEntity = NewActivityGroup
        ElseIf EntityType Is GetType(InterTankFlow) Then
            ' At least two reservoirs are required; with fewer the call throws before any name is
            ' proposed or entity built, and SetInitialReservoirs then sets up the new flow's
            ' reservoirs.
            If xModel.Reservoirs.Count < 2 Then Throw New FUTUREInvalidDataException("Do not have two reservoirs to use as initial set-up for a Inter-Tank Flow. ")
            NewName = "InterTankFlow_" & (xModel.InterTankFlows.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewInterTankFlow As New InterTankFlow(xModel, NewName)
            NewInterTankFlow.SetInitialReservoirs()
            xEntity = NewInterTankFlow
        ElseIf EntityType Is GetType(Connector) Then
            ' The model needs at least one production network and at least one network of any
            ' other type; otherwise an exception is thrown and nothing is created.
            If Not xModel.Networks.Any(Function(n) (n.NetworkType = Network.NetworkTypeList.ftProduction)) OrElse Not xModel.Networks.Any(Function(n) (n.NetworkType <> Network.NetworkTypeList.ftProduction)) Then
                Throw New FUTUREInvalidDataException("The model should have a production and an injection network to use an 'Production-Injection Link")
            End If

            NewName = "Link_" & (xModel.Connectors.Count + 1).ToString

            xModel.NameCheck(NewName)
            Dim NewProductionInjectionLink As New Connector(xModel, NewName)
            ' The link's initial nodes are set from the active node of the active network.
            NewProductionInjectionLink.SetInitialNodes(xModel.ActiveNetwork.ActiveNode)
            xEntity = NewProductionInjectionLink


        Else
            ' Any type not listed gives Nothing, and no edit form is shown.
            xEntity = Nothing
        End If
        If xEntity IsNot Nothing Then
            ' When the edit form is requested it opens on the new entity straight away. Callers
            ' that pass showEditForm False, such as FindOrCreateEntityInModel, get the entity back
            ' without any dialog.
            If showEditForm Then
                GUIEditSpecificEntity(xEntity, True)

                ' A network is brought into view only if, once GUIEditSpecificEntity returns, it
                ' is neither deleted nor being deleted.
                If EntityType Is GetType(Network) AndAlso xEntity IsNot Nothing AndAlso Not (xEntity.IsBeingDeleted Or xEntity.IsDeleted) Then
                    'This is so we can see the new network by doing a View Model after doing an Add Network
                    BringNetworkToView(xEntity)
                End If

            End If
        End If
        Return xEntity

    End Function


    Private Sub BringNetworkToView(xNetwork As Network)
        Dim xModelGUI As ModelMainGUIControl = Nothing
        ' If the network's parent model has no GUI control in ModelAndGUIMap, nothing is
        ' displayed.
        If ModelAndGUIMap.TryGetValue(xNetwork.ParentModel, xModelGUI) Then xModelGUI.DisplayMapView(xNetwork)
    End Sub


    ''' <summary>
    ''' Creates a map label or container inside the given map-bearing entity at newBounds and always
    ''' opens its edit form. Any other type, or a Nothing container, returns Nothing.
    ''' </summary>
    Friend Function GUIAddNewMapEntity(EntityType As Type, xEntityWithMapGUI As IEntityWithMapGUI, newBounds As RectangleF) As IEntityWithGUI
        If xEntityWithMapGUI Is Nothing Then Return Nothing

        Dim xModel As Model = xEntityWithMapGUI.ParentModel

        Dim NewName As String

        Dim xEntity As IEntityWithGUI = Nothing
        ' Select Case compares the Type object with each GetType(...) value, so only these two
        ' exact types match and subclasses fall through.
        Select Case EntityType

            Case GetType(MapLabel)
                ' Numbering counts labels in the container's own MapModel, while NameCheck is
                ' called on the parent model.
                NewName = "Label_" & (xEntityWithMapGUI.MapModel.MapLabels.Count + 1).ToString
                xModel.NameCheck(NewName)

                Dim NewLabel As New MapLabel(xEntityWithMapGUI, NewName, newBounds)
                xEntity = NewLabel
            Case GetType(MapContainerLabel)
                NewName = "Container_" & (xEntityWithMapGUI.MapModel.MapContainerLabels.Count + 1).ToString
                xModel.NameCheck(NewName)

                Dim NewContainer As New MapContainerLabel(xEntityWithMapGUI, NewName, newBounds)
                xEntity = NewContainer

        End Select
        If xEntity IsNot Nothing Then
            GUIEditSpecificEntity(xEntity, True)
        End If
        Return xEntity

    End Function

    Private Sub EditSelectionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EditSelectionToolStripMenuItem.Click, TableEditSelectionToolStripMenuItem.Click
        Try
            ' The table menu item sets ShowInTable; the plain edit item clears it. Both edit the
            ' current selection in the active model view.
            Dim ShowInTable As Boolean = (sender Is TableEditSelectionToolStripMenuItem)
            Dim xModelGUI As ModelMainGUIControl = GetActiveModelGUI(False)
            If xModelGUI IsNot Nothing Then
                GUIEditEntities(xModelGUI.GetSelectedEntities(), ShowInTable, False)
            Else
                ' Without an active model view, a message is shown and nothing is edited.
                EvvezoMessageBox.Show("There is no active model to edit.", "Edit Entity")
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
#End Region


End Class
