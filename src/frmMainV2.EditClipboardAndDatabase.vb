' Handles the main window's editing commands: opening picker, single-entity and table editors for
' model entities, routing cut, copy and paste to the active docked control, and creating, opening,
' restoring and maintaining databases. Menu clicks map an item to an entity type and pass it to
' ShowSelectForm, while GUIEditEntities is the shared entry for editing a chosen list of entities.
' For a given list, GUIEditEntities picks either a new table form per call from GetEditTableForm
' or a cached per-type single-entity form from GetEditEntityForm. Clipboard commands do no copying
' themselves; they wrap the active control's methods with a wait cursor, a status bar message and
' GUI error reporting.
Imports System.Threading
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.WinForms.DataGrid
Imports FutureDataStructures.Enums
Imports FUTURE.Utilities
Imports System.IO
Imports TeeChart.Themes._Colors
Imports FutureDataStructures
Imports FutureData
Imports SpreadsheetGear
Imports TeeChart
Imports SpreadsheetGear.Shapes
Imports Syncfusion.Win32
Imports Syncfusion.Windows.Forms.Spreadsheet.CommonDialogs
Imports MindFusion.Diagramming
Imports System.Data.Common

Partial Public Class frmMainV2
    Inherits RibbonForm


#Region "New edit dialogs designed for complex types"

    ''' <summary>
    ''' One handler serves both the plain edit items and the table edit items for every entity kind,
    ''' so the menu item's parent decides which editor style to prefer.
    ''' </summary>
    Private Sub EditEntitiesToolStrip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableEditProductionInjectionLinkToolStripMenuItem.Click, EditProductionInjectionLinkToolStripMenuItem.Click, EditWellElementToolStripMenuItem.Click, EditNodeToolStripMenuItem.Click, EditReservoirToolStripMenuItem.Click, EditCategorizationToolStripMenuItem.Click, EditActivityGroupToolStripMenuItem.Click, EditReportingGroupToolStripMenuItem.Click, EditHCFieldToolStripMenuItem.Click, EditInterTankFlowToolStripMenuItem.Click, EditNetworkToolStripMenuItem.Click, EditPlannedChangeToolStripMenuItem.Click, EditCurbToolStripMenuItem.Click, EditWorkSequenceToolStripMenuItem.Click, EditRecurrentPaymentToolStripMenuItem.Click, EditSpreadsheetCalculationToolStripMenuItem.Click, TableEditWellElementToolStripMenuItem.Click, TableEditNodeToolStripMenuItem.Click, TableEditReservoirToolStripMenuItem.Click, TableEditCategorizationToolStripMenuItem.Click, TableEditActivityGroupToolStripMenuItem.Click, TableEditReportingGroupToolStripMenuItem.Click, TableEditHCFieldToolStripMenuItem.Click, TableEditInterTankFlowToolStripMenuItem.Click, TableEditNetworkToolStripMenuItem.Click, TableEditPlannedChangeToolStripMenuItem.Click, TableEditCurbToolStripMenuItem.Click, TableEditWorkSequenceToolStripMenuItem.Click, TableEditRecurrentPaymentToolStripMenuItem.Click, TableEditSpreadsheetCalculationToolStripMenuItem.Click
        Try
            Dim clickedItem = TryCast(sender, ToolStripMenuItem)
            If clickedItem Is Nothing Then Exit Sub
            Dim ThisClickIsForTable As Boolean
            ' Only items whose OwnerItem is the table edit drop-down count as table clicks; every
            ' other item opens in single-entity mode.
            If clickedItem.OwnerItem Is TableEditToolStripDropDownButton Then
                ThisClickIsForTable = True
            Else
                ThisClickIsForTable = False
            End If

            ' A Nothing result means the item text matched no entity type, and the click then does
            ' nothing.
            Dim EntityType As Type = GetEntityTypeFromToolStripItemText(clickedItem)


            If EntityType IsNot Nothing Then
                ShowSelectForm(EntityType, ThisClickIsForTable)
            End If
        Catch ex As Exception
            ' Any exception goes to the shared GUI error reporter instead of escaping the event
            ' handler.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh picker dialog for the entity type, seeds it with the table preference and the
    ''' entity already active, shows it modally over this window and disposes it once it closes; any
    ''' type not listed here gets no dialog.
    ''' </summary>
    Public Overloads Sub ShowSelectForm(ByVal entityType As Type, Optional ByVal IsTablePreferred As Boolean = False, Optional ByVal CurrentActiveEntity As EntityInModel = Nothing)
        Dim thisSelectForm As SelectEntityForm
        If entityType Is GetType(Network) Then
            thisSelectForm = New SelectNetworkForm
        ElseIf entityType Is GetType(Node) Then
            thisSelectForm = New SelectNodeForm
        ElseIf entityType Is GetType(Connector) Then
            thisSelectForm = New SelectConnectorForm
        ElseIf entityType Is GetType(Reservoir) Then
            thisSelectForm = New SelectReservoirForm
        ElseIf entityType Is GetType(Well) Then
            ' The well picker is the only one built with an argument, the form's current
            ' wellFilterOption.
            thisSelectForm = New SelectWellForm(wellFilterOption)
        ElseIf entityType Is GetType(PlannedChange) Then
            thisSelectForm = New SelectPlannedChangeForm
        ElseIf entityType Is GetType(WorkSequence) Then
            thisSelectForm = New SelectWorkSequenceForm
        ElseIf entityType Is GetType(ReportingGroup) Then
            thisSelectForm = New SelectReportingGroupsForm
        ElseIf entityType Is GetType(HCField) Then
            thisSelectForm = New SelectHCFieldForm
        ElseIf entityType Is GetType(RecurrentPayment) Then
            thisSelectForm = New SelectRecurrentPaymentForm
        ElseIf entityType Is GetType(SpreadsheetCalculation) Then
            thisSelectForm = New SelectSpreadsheetCalculationForm
        ElseIf entityType Is GetType(Curb) Then
            thisSelectForm = New SelectCurbForm
        ElseIf entityType Is GetType(Categorisation) Then
            thisSelectForm = New SelectCategorisationsForm
        ElseIf entityType Is GetType(InterTankFlow) Then
            thisSelectForm = New SelectInterTankFlowForm
        ElseIf entityType Is GetType(ActivityGroup) Then
            thisSelectForm = New SelectActivityGroupForm
        Else
            thisSelectForm = Nothing
        End If
        If thisSelectForm IsNot Nothing Then
            ' The checkbox is set before ShowDialog so the picker opens with the editor style the
            ' caller chose.
            thisSelectForm.EditTableOption.Checked = IsTablePreferred
            thisSelectForm.CurrentActiveEntity = CurrentActiveEntity
            thisSelectForm.ShowDialog(Me)
            ' Each call creates its own picker, so it is disposed straight after the modal dialog
            ' returns.
            thisSelectForm.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' Starts a named thread that builds and discards a few heavy edit forms, so later opening of
    ''' those forms costs less.
    ''' </summary>
    Private Sub StartBackgroundThreadForJITcompilation()
        Dim jitThread = New Thread(AddressOf SetUpInstancesOfFormsToForceJITcompilation) With {.Name = "Background JIT compilation"}
        jitThread.Start()
    End Sub

    ''' <summary>
    ''' Creates one instance each of the well, reservoir and node edit forms, touches their Text and
    ''' disposes them; nothing produced here is kept.
    ''' </summary>
    Private Sub SetUpInstancesOfFormsToForceJITcompilation()
        Try
            'Forces JIT compiler to load most of the FORM classes.  Hideous for load times though
            Dim dummyWellForm As New EditWellForm()
            Dim dummyReservoirForm As New EditReservoirForm()
            Dim dummyNodeForm As New EditNodeForm()

            dummyWellForm.Text = "Something"
            dummyWellForm.Dispose()
            dummyReservoirForm.Text = "Something"
            dummyReservoirForm.Dispose()
            dummyNodeForm.Text = "Something"
            dummyNodeForm.Dispose()

        Catch ex As Exception
            'gonna pretend this didn't happen.  If an exception occurs while we set Text to something
            'it won't be a big issue.  We are JIT-compiling the form anyway and we're throwing the form away
        End Try

    End Sub

#End Region 'New edit dialogs designed for complex types

    ''' <summary>
    ''' Returns one cached single-entity edit form per entity type, kept in the window's fields and
    ''' rebuilt only when the field is Nothing or the form has been disposed. Cancelled edits close
    ''' the form while others only hide it, so one instance can be shown again for later edits.
    ''' Returns Nothing for any unlisted type.
    ''' </summary>
    Private Function GetEditEntityForm(ByVal entityType As Type) As EditRunEntityForm
        If entityType Is GetType(Network) Then
            If _EditNetworkForm Is Nothing OrElse _EditNetworkForm.IsDisposed Then
                _EditNetworkForm = New EditNetworkForm()
            End If
            Return _EditNetworkForm
        ElseIf entityType Is GetType(Node) Then
            If _EditNodeForm Is Nothing OrElse _EditNodeForm.IsDisposed Then
                _EditNodeForm = New EditNodeForm()
            End If
            Return _EditNodeForm
        ElseIf entityType Is GetType(Reservoir) Then
            If (_EditReservoirForm Is Nothing) OrElse _EditReservoirForm.IsDisposed Then
                _EditReservoirForm = New EditReservoirForm()
            End If
            Return _EditReservoirForm
        ElseIf entityType Is GetType(Well) Then
            If _EditWellForm Is Nothing OrElse _EditWellForm.IsDisposed Then
                _EditWellForm = New EditWellForm
            End If
            Return _EditWellForm
        ElseIf entityType Is GetType(PlannedChange) Or entityType Is GetType(Curb) Then
            If _EditModificationForm Is Nothing OrElse _EditModificationForm.IsDisposed Then
                _EditModificationForm = New EditModificationForm
            End If
            Return _EditModificationForm
        ElseIf entityType Is GetType(ActivityGroup) Then
            If _EditActivityGroupForm Is Nothing OrElse _EditActivityGroupForm.IsDisposed Then
                _EditActivityGroupForm = New EditActivityGroupForm
            End If
            Return _EditActivityGroupForm
        ElseIf entityType Is GetType(RecurrentPayment) Then
            If _EditRecurrentPaymentForm Is Nothing OrElse _EditRecurrentPaymentForm.IsDisposed Then
                _EditRecurrentPaymentForm = New EditRecurrentPaymentForm()
            End If
            Return _EditRecurrentPaymentForm
        ElseIf entityType Is GetType(WorkSequence) Then
            If _EditWorkSequenceForm Is Nothing OrElse _EditWorkSequenceForm.IsDisposed Then
                _EditWorkSequenceForm = New EditWorkSequenceForm()
            End If
            Return _EditWorkSequenceForm
        ElseIf entityType Is GetType(ReportingGroup) Then
            If _EditReportingGroupForm Is Nothing OrElse _EditReportingGroupForm.IsDisposed Then
                _EditReportingGroupForm = New EditReportingGroupForm()
            End If
            Return _EditReportingGroupForm
        ElseIf entityType Is GetType(HCField) Then
            If _EditHCFieldForm Is Nothing OrElse _EditHCFieldForm.IsDisposed Then
                _EditHCFieldForm = New EditHCFieldForm()
            End If
            Return _EditHCFieldForm
        ElseIf entityType Is GetType(SpreadsheetCalculation) Then
            If _EditSpreadsheetCalculation Is Nothing OrElse _EditSpreadsheetCalculation.IsDisposed Then
                _EditSpreadsheetCalculation = New EditSpreadsheetCalculationForm()
            End If
            Return _EditSpreadsheetCalculation
        ElseIf entityType Is GetType(Categorisation) Then
            If _EditCategorisationForm Is Nothing OrElse _EditCategorisationForm.IsDisposed Then
                _EditCategorisationForm = New EditCategorisationForm
            End If
            Return _EditCategorisationForm
        ElseIf entityType Is GetType(InterTankFlow) Then
            If _EditInterTankFlowForm Is Nothing OrElse _EditInterTankFlowForm.IsDisposed Then
                _EditInterTankFlowForm = New EditInterTankFlow
            End If
            Return _EditInterTankFlowForm
        ElseIf entityType Is GetType(MapLabel) Or entityType Is GetType(MapContainerLabel) Then
            If _EditMapLabelOrContainerForm Is Nothing OrElse _EditMapLabelOrContainerForm.IsDisposed Then
                _EditMapLabelOrContainerForm = New EditMapLabelOrContainerForm
            End If
            Return _EditMapLabelOrContainerForm

        ElseIf entityType Is GetType(Connector) Then
            If _EditConnectorForm Is Nothing OrElse _EditConnectorForm.IsDisposed Then
                _EditConnectorForm = New EditConnectorForm
            End If
            Return _EditConnectorForm
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Unlike the single-entity forms, a new table form bound to the given model is built on every
    ''' call and disposed by the caller. Wells map to the well segment table form, and any other
    ''' unlisted type raises a FUTUREException instead of returning Nothing.
    ''' </summary>
    Private Function GetEditTableForm(ByVal entityType As Type, ByVal parentRun As Model) As ITableEditForm
        If entityType Is GetType(Network) Then
            Return New TableEditNetworkForm(parentRun)
        ElseIf entityType Is GetType(Node) Then
            Return New TableEditNodeForm(parentRun)
        ElseIf entityType Is GetType(Reservoir) Then
            Return New TableEditReservoirForm(parentRun)
        ElseIf entityType Is GetType(Well) Then
            Return New TableEditWellSegmentForm(parentRun)
        ElseIf entityType Is GetType(PlannedChange) Then
            Return New TableEditPlannedChangeForm(parentRun)
        ElseIf entityType Is GetType(Curb) Then
            Return New TableEditCurbForm(parentRun)
        ElseIf entityType Is GetType(InterTankFlow) Then
            Return New TableEditInterTankFlowForm(parentRun)
        ElseIf entityType Is GetType(ActivityGroup) Then
            Return New TableEditActivityGroupForm(parentRun)
        ElseIf entityType Is GetType(WorkSequence) Then
            Return New TableEditWorkSequenceForm(parentRun)
        ElseIf entityType Is GetType(Connector) Then
            Return New TableEditConnectorForm(parentRun)
        Else
            Throw New FUTUREException("GetEditTableForm Is Not yet defined For - " & entityType.ToString)
        End If
    End Function

    ''' <summary>
    ''' Comparison delegate for List.Sort: Nothing sorts before any entity, two Nothings are equal,
    ''' and otherwise entity names are compared with String.CompareTo; e.g. (Nothing, "A") gives -1
    ''' and ("B", "A") gives a positive value.
    ''' </summary>
    Public Function CompareEntityInRunByName(ByVal EntityInRun_A As EntityInModel, ByVal EntityInRun_B As EntityInModel) As Integer
        Dim Result_A_B As Integer
        If EntityInRun_A Is Nothing Then
            If EntityInRun_B Is Nothing Then
                Result_A_B = 0
            Else
                Result_A_B = -1
            End If
        Else
            If EntityInRun_B Is Nothing Then
                Result_A_B = 1
            Else
                Result_A_B = EntityInRun_A.Name.CompareTo((EntityInRun_B.Name))
            End If
        End If
        Return Result_A_B
    End Function

    ''' <summary>
    ''' Opens the editor for a list of entities of one exact runtime type and returns the dialog's
    ''' result, or Abort when the list is empty, mixed or has no matching editor. The caller's list
    ''' is sorted by name in place, so the editor opens on the alphabetically first entity.
    ''' </summary>
    Public Function GUIEditEntities(ByVal entitiesCollection As List(Of EntityInModel), ByVal useTableEdit As Boolean, ByVal newEntityFlag As Boolean) As DialogResult
        If entitiesCollection Is Nothing OrElse entitiesCollection.Count = 0 Then
            EvvezoTaskDialog.EvvezoMessageBox.Show("There are no selected entities to edit.", "Edit Entity")
            Return DialogResult.Abort
        End If
        'Take all the common properties off the first object, hoping the the group share common properties
        entitiesCollection.Sort(AddressOf CompareEntityInRunByName)

        ' Index 0 is safe because empty and Nothing lists returned Abort above.
        Dim firstEntity As EntityInModel = entitiesCollection(0)

        'Check that the collection is homogenous
        Dim EntityType As Type = firstEntity.GetType
        ' Types are compared exactly, so a subclass instance mixed with its base class counts as a
        ' mixed selection.
        For i As Integer = 1 To entitiesCollection.Count - 1
            If entitiesCollection(i).GetType IsNot EntityType Then
                EvvezoTaskDialog.EvvezoMessageBox.Show("Selection contains a combination of " & EntityType.Name & "s  and " & entitiesCollection(i).GetType.Name & "s.", "Cannot edit multiple entities of different types", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                Return DialogResult.Abort
            End If
        Next

        Dim DlgResult As DialogResult
        If useTableEdit Then
            ' The model comes from the first entity only; the homogeneity check does not check
            ' that all entities share one model.
            Dim Tableform As ITableEditForm = GetEditTableForm(EntityType, entitiesCollection.Item(0).ParentModel)
            If Tableform Is Nothing Then Return DialogResult.Abort
            With Tableform
                ' The table form's list is cleared before filling so it holds exactly the caller's
                ' entities.
                .EntitiesCollection.Clear()

                .EntitiesCollection.AddRange(entitiesCollection)
                ' Scenario choice is asked for before the table dialog is shown.
                .UserSelectsScenarios()

                DlgResult = .ShowDialog(fMainForm)
                ' Table forms are not cached, so each one is disposed as soon as its dialog
                ' closes.
                .Dispose()
                Tableform = Nothing
            End With
        Else
            Dim formToUse As EditRunEntityForm = GetEditEntityForm(EntityType)
            If formToUse Is Nothing Then Return DialogResult.Abort
            With formToUse
                ' Order matters here: the list is filled before the starting count is noted, and
                ' the undo history is reset before the first entity is loaded, so the form's undo
                ' and entity count reflect this edit session only.
                .NewEntityFlag = newEntityFlag
                .GUIEntities.Clear()
                .GUIEntities.AddRange(entitiesCollection)
                .TakeNoteOfCountOfGuiEntitiesAtStartOfEdits()
                .ResetUserUndo()
                .SetModelEntity(.GUIEntities(0))
                Try
                    ' If the cached form is already disposed, DlgResult keeps its default None and
                    ' nothing is shown.
                    If Not .IsDisposed Then
                        ' Mono's ShowDialog keeps the result a reused form last closed with; .NET clears it.
                        .DialogResult = DialogResult.None
                        DlgResult = .ShowDialog(Me)
                        ' Cancel closes the form; any other result only hides it so the cached
                        ' instance can be shown again.
                        If DlgResult = DialogResult.Cancel Then
                            .Close()
                        Else
                            .Hide()
                        End If
                    End If

                Catch ex As Exception
                    Try
                        ' User edits are undone before shutdown, so a failure inside the dialog
                        ' does not leave entities half edited.
                        .UndoAllUserEdits()
                        .ShutdownAfterException()
                        EvvezoTaskDialog.EvvezoMsgBox("Error encountered. Edits have been cancelled.", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                    Catch ex2 As Exception
                        ' A failure during the recovery itself is reported through the GUI error
                        ' handler instead of being rethrown.
                        ErrorsFromGUI(True, ex2, "", Nothing)
                    End Try
                End Try
            End With
            formToUse = Nothing
        End If
        Return DlgResult
    End Function

    ''' <summary>
    ''' Wraps a single entity in a list and always uses the single-entity editor, never the table
    ''' form; Nothing returns Abort.
    ''' </summary>
    Public Function GUIEditSpecificEntity(ByVal EntityToEdit As EntityInModel, ByVal newEntityFlag As Boolean) As DialogResult

        If EntityToEdit Is Nothing Then Return System.Windows.Forms.DialogResult.Abort

        Dim EntitiesCollection As New List(Of EntityInModel)
        EntitiesCollection.Add(EntityToEdit)


        Return GUIEditEntities(EntitiesCollection, False, newEntityFlag)
    End Function


    ''' <summary>
    ''' Returns the docked explorer already showing the given address (exact, case-sensitive string
    ''' match) or opens a new one on the databases dock page.
    ''' </summary>
    Friend Function FindExplorerInMDI(DBAddress As String) As Explorer
        For Each dockedControl As FutureGUIDockableControl In Me.DatabasesDockPage.GetDockedControls
            Dim anExplorer As Explorer = TryCast(dockedControl, Explorer)
            If anExplorer IsNot Nothing Then
                If DBAddress.Equals(anExplorer.DatabaseAddress) Then
                    Return anExplorer
                End If
            End If
        Next
        'Open a new explorer if none is showing this database
        Dim NewExplorer As New Explorer(DBAddress)
        ' An empty DatabaseAddress after construction means the explorer could not attach to the
        ' database, so it is closed and Nothing is returned.
        If NewExplorer.DatabaseAddress = "" Then
            NewExplorer.Close()
            Return Nothing
        Else
            NewExplorer.ShowOnMainForm(Me.DatabasesDockPage)
            Return NewExplorer
        End If
    End Function

    ''' <summary>
    ''' The wait cursor covers only the construction of the comparison form and is reset before
    ''' ShowDialog, so the user gets a normal cursor inside the dialog; Finally resets it again on
    ''' any error.
    ''' </summary>
    Private Sub CompareNamesToHistoricalToolStripButton_Click(sender As Object, e As EventArgs) Handles CompareNamesToHistoricalToolStripButton.Click
        Dim mouseCursor As Cursor
        Try
            mouseCursor = Cursors.WaitCursor
            SetMicePointers(mouseCursor)
            Using formToUse As New CheckAgainstHistoricals
                mouseCursor = Cursors.Default
                SetMicePointers(mouseCursor)
                formToUse.ShowDialog(Me)
            End Using

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            mouseCursor = Cursors.Default
            SetMicePointers(mouseCursor)
        End Try
    End Sub

#Region "Cut/Copy/Paste"
    Public Property OverwriteOrCreateCopyStatus As OverwriteOrCreateCopyStates
        Get
            Return _OverwriteOrCreateCopyStatus
        End Get
        Set(value As OverwriteOrCreateCopyStates)
            _OverwriteOrCreateCopyStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the state to zero also empties EntitiesInClipboard, so leaving the cut or copy state
    ''' throws away whatever was held.
    ''' </summary>
    Public Property CutCopyStatus As DatabaseItem.CutCopyStates
        Get
            Return m_CutCopyStatus
        End Get
        Set(value As DatabaseItem.CutCopyStates)
            m_CutCopyStatus = value
            If value = 0 Then EntitiesInClipboard.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Cut, copy and the paste commands below share one pattern: wait cursor and status text, a
    ''' call to the active docked control, and a Finally that restores "Ready" and the default
    ''' cursor even when no control is active or the call throws.
    ''' </summary>
    Friend Sub CutSelected(sender As Object, e As EventArgs) Handles CutToolStripButton.Click
        Dim mouseCursor As Cursor
        Try
            mouseCursor = Cursors.WaitCursor
            SetMicePointers(mouseCursor)
            UpdateStatusBarText("Cutting...")
            ' The null-conditional call makes the command a no-op when no docked control is
            ' active.
            ActiveDockedControl?.CutSelectedItems()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            UpdateStatusBarText("Ready")
            mouseCursor = Cursors.Default
            SetMicePointers(mouseCursor)
        End Try
    End Sub

    Friend Sub CopySelected(sender As Object, e As EventArgs) Handles CopyToolStripSplitButton.ButtonClick, CopyToolStripMenuItem.Click
        Dim mouseCursor As Cursor
        Try
            mouseCursor = Cursors.WaitCursor
            SetMicePointers(mouseCursor)
            UpdateStatusBarText("Copying...")
            ActiveDockedControl?.CopySelectedItems()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            UpdateStatusBarText("Ready")
            mouseCursor = Cursors.Default
            SetMicePointers(mouseCursor)
        End Try
    End Sub

    Friend Sub PasteToSelected(sender As Object, e As EventArgs) Handles PasteToolStripSplitButton.ButtonClick, PasteToolStripMenuItem.Click
        Dim mouseCursor As Cursor
        Try
            mouseCursor = Cursors.WaitCursor
            SetMicePointers(mouseCursor)
            UpdateStatusBarText("Pasting...")
            ActiveDockedControl?.PasteFromClipboard()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            UpdateStatusBarText("Ready")
            mouseCursor = Cursors.Default
            SetMicePointers(mouseCursor)
        End Try
    End Sub


    ''' <summary>
    ''' Same as a normal paste but calls PasteUnaccompanied on the active control.
    ''' </summary>
    Friend Sub PasteWithoutChildNodesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteWithoutChildNodesToolStripMenuItem.Click
        Dim mouseCursor As Cursor
        Try
            mouseCursor = Cursors.WaitCursor
            SetMicePointers(mouseCursor)
            UpdateStatusBarText("Pasting...")
            ActiveDockedControl?.PasteUnaccompanied()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            UpdateStatusBarText("Ready")
            mouseCursor = Cursors.Default
            SetMicePointers(mouseCursor)
        End Try
    End Sub

    Private Sub CopyAsTextToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyAsTextToolStripMenuItem.Click
        Try
            ' Only a model view supports copying as text; for any other active control the TryCast
            ' gives Nothing and the click does nothing.
            TryCast(ActiveDockedControl, ModelMainGUIControl)?.CopySelectionAsTextToWindowsClipboard()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub PasteFormatToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteFormatToolStripMenuItem.Click
        Try
            ' Like copy as text, pasting a format only acts when the active control is a model
            ' view.
            TryCast(ActiveDockedControl, ModelMainGUIControl)?.PasteEntityFormat()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Friend Sub DeleteSelected(sender As Object, e As System.EventArgs)
        'Doesn't do anything any more!
    End Sub

#End Region 'Cut/Copy/Paste

#Region "Editing entire runs"

    ''' <summary>
    ''' Lets the user pick an earlier saved version of the active model and opens the chosen run.
    ''' </summary>
    Private Sub OpenPreviousVersionOfModelToolStripButton_Click(sender As Object, e As EventArgs) Handles OpenPreviousVersionOfModelToolStripButton.Click
        Try
            Dim HistoricalRun As DatabaseRun = Nothing

            Dim referenceRun As Model = fMainForm.GetActiveModel(True)
            ' The null-conditional call leaves HistoricalRun as Nothing when no model is active,
            ' and the form is then built with Nothing.
            HistoricalRun = referenceRun?(False)

            Using recoverHistoricModelForm As New OpenPreviousVersionForm(HistoricalRun)
                Dim userReponse As DialogResult = recoverHistoricModelForm.ShowDialog(Me)
                If userReponse = DialogResult.OK Then
                    ' The wait cursor is set only after the user confirms with OK; Finally resets
                    ' it on every path.
                    Utilities.SetToWaitCursor()
                    ' OK with no run chosen closes without opening anything.
                    If recoverHistoricModelForm.DBRunToRestore IsNot Nothing Then
                        recoverHistoricModelForm.DBRunToRestore.Open()
                    End If
                End If
            End Using


        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            SetToDefaultCursor()
        End Try
    End Sub
#End Region 'Editing entire runs

#Region "Database stuff"

    ''' <summary>
    ''' Asks for a file name, adds the right extension when missing, replaces any existing file
    ''' (closing it first if it is open), creates the database or login file and then opens it in
    ''' the database explorer.
    ''' </summary>
    Private Sub CreateNewFutureDatabase(ByVal fileTypeExtension As String)    'fileTypeExtension is ".ftrs", ".ftrx" or ".ftrl"
        Try
            Dim DBaddress As String
            Dim myNewDBdlg As New SaveFileDialog
            myNewDBdlg.FileName = ""
            Select Case fileTypeExtension
                Case ".ftrx"
                    myNewDBdlg.Title = "Create empty .ftrx (SqlServerCe) database"
                Case ".ftrs"
                    myNewDBdlg.Title = "Create empty .ftrs (SQLite) database"
                Case ".ftrl"
                    myNewDBdlg.Title = "Create empty .ftrl database login"
                Case Else
                    ' An unknown extension throws before any dialog is shown, and the catch below
                    ' reports it.
                    Throw New FUTUREException("Unrecognized database file type '" & fileTypeExtension & "'")

            End Select
            myNewDBdlg.CheckFileExists = False
            myNewDBdlg.OverwritePrompt = True
            myNewDBdlg.Filter = "FUTURES files (*.ftrs, *.ftrl, *.ftrx)|*.ftr*|Access database (*.mdb*)|*.mdb*|ODBC data source name files (*.dsn)|*.dsn*|Universal data link files (*.udl)|*.udl*|All files (*.*)|*.*"
            myNewDBdlg.ShowDialog(Me)

            ' An empty file name means the dialog was cancelled, so nothing is created.
            If Len(myNewDBdlg.FileName) = 0 Then Exit Sub
            DBaddress = Trim(myNewDBdlg.FileName)
            myNewDBdlg = Nothing
            ' Only the end of the path, from seven characters before its end, is searched,
            ' lower-cased, for ".ftr". For example "C:\data\new" has length 11, so the search
            ' starts at position 5, finds nothing and becomes "C:\data\new.ftrs" for a new SQLite
            ' file.
            Dim DBAddressIndexOfExt As Integer = InStr(Len(DBaddress) - 6, DBaddress.ToLower, ".ftr")
            If DBAddressIndexOfExt <= 0 Then DBaddress &= fileTypeExtension

            ' The save dialog has already asked whether to overwrite, so an existing file is
            ' deleted outright.
            If File.Exists(DBaddress) Then
                For i As Integer = 0 To FutureApp.FutureDatabasesInUse.Count - 1
                    Dim thisDB As FUTUREDatabase = FutureApp.FutureDatabasesInUse(i)
                    ' The address is matched as an exact string, and only the first open database
                    ' with it is disposed.
                    If thisDB.Address = DBaddress Then
                        thisDB.Dispose()
                        ' Waits one second after disposing the open database before the file is
                        ' deleted.
                        Thread.Sleep(1000)
                        Exit For
                    End If
                Next i
                File.Delete(DBaddress)
            End If

            Select Case fileTypeExtension
                Case ".ftrl"
                    ' For a login file the login specification dialog stands in for database
                    ' creation; Cancel ends the whole command.
                    Using dlg As New DbLoginSpecificationForm(DBaddress)
                        dlg.ShowDialog()
                        If dlg.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
                    End Using

                    Dim ReplyYN As MsgBoxResult = EvvezoTaskDialog.EvvezoMsgBox("Is this a FUTURES database?" & vbCr & vbCr & "Click 'Yes' if the database is to hold FUTURES models and you want to see the Database Explorer window. " & vbCr & vbCr & "Click 'No' if you are creating a link to an external non-FUTURE database, e.g. a database of historical production data.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Display FUTURES Database Explorer Window?")
                    ' Answering No leaves the login in place but skips opening the database
                    ' explorer.
                    If ReplyYN = MsgBoxResult.No Then Exit Sub
                Case ".ftrs"
                    FutureApp.CreateFtrsDatabase(DBaddress)
                Case ".ftrx"
                    FutureApp.CreateFtrxDatabase(DBaddress)
                Case Else
                    Throw New FUTUREException("Unrecognized database file type '" & fileTypeExtension & "'")
            End Select

            ' Reached only after a database has been created or a login confirmed as a FUTURES
            ' database.
            OpenDBExplorer(DBaddress)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub PHDWinToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PHDWinToolStripMenuItem.Click
        Try
            Using PHDWinDlg = New ExportForPHDWin()
                PHDWinDlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ExportPaymentProfilesToolStripButton_Click(sender As Object, e As EventArgs) Handles ExportPaymentProfilesToolStripButton.Click
        Try
            Using Payments = New ExportPaymentsForm()
                Payments.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows model settings for the active model and afterwards raises ModelChanged whatever the
    ''' dialog result, so views refresh even if nothing was changed.
    ''' </summary>
    Private Sub ModelSettingsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelSettingsToolStripButton.Click
        Try
            Dim activeVersion As Model = GetActiveModel(False)
            If activeVersion IsNot Nothing Then
                Using ModelSettingsBox As New ModelSettingsForm(activeVersion)
                    ModelSettingsBox.ShowDialog(Me)
                    RaiseModelChanged(New FutureEventArgs(activeVersion))
                End Using
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show("Please select a Model to edit.")
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub PermissionsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PermissionsToolStripButton.Click
        Try
            ' This check uses FutureApp.ActiveModel rather than GetActiveModel, and the
            ' permissions form is built without a model argument.
            If FutureApp.ActiveModel IsNot Nothing Then
                Using ModelPermissionsBox As New frmPermissionLists()
                    ModelPermissionsBox.ShowDialog(Me)
                End Using
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show("Please select a Model to edit.")
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    Private Sub ReadScenarioSettingsToolStripButton_Click(sender As Object, e As EventArgs) Handles ReadScenarioSettingsToolStripButton.Click
        Try
            ' The active model is passed as it is; this handler does not check for Nothing.
            Using readData As New CopyRunToScenario(FutureApp.ActiveModel)
                readData.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user choose a database file and starts maintenance on it without waiting for it to
    ''' finish.
    ''' </summary>
    Private Sub RunMaintenanceNowToolStripButton_Click(sender As Object, e As EventArgs) Handles RunMaintenanceNowToolStripButton.Click
        Try
            Dim myDialog As OpenFileDialog = (New FutureOpenFileDialog).OFD
            Dim FilterIndexField As Integer
            Dim DBaddress As String

            myDialog.FileName = ""
            myDialog.Title = "Select Database Requiring Maintenance"

            FilterIndexField = MyFutureUserSettings.FileOpenDialogFilterIndex
            ' Only a saved filter index from 1 to 4 is restored; 0 or any higher value leaves the
            ' dialog's default filter.
            If FilterIndexField > 0 And FilterIndexField < 5 Then myDialog.FilterIndex = FilterIndexField

            myDialog.ShowDialog(Me)

            ' Cancelling resets the cursor and leaves the saved filter index unchanged.
            If Len(myDialog.FileName) = 0 Then
                Dim mouseCursor As Cursor = Cursors.Default
                SetMicePointers(mouseCursor)
                Exit Sub
            End If
            DBaddress = myDialog.FileName

            MyFutureUserSettings.FileOpenDialogFilterIndex = myDialog.FilterIndex
            myDialog = Nothing

            ' A file that looks like SqlServerCe is checked for corruption first, so maintenance
            ' begins on a file that has passed that check.
            If GenericDatabase.AddressAppearsToBeOfSqlServerCe(DBaddress) Then GenericDatabase.EnsureSqlServerCeUncorrupt(DBaddress)

            ' The async maintenance call is not awaited, so the handler returns at once, and
            ' exceptions raised later by that work never reach this catch.
            FutureApp.FutureDatabaseFromAddress(DBaddress).CarryOutMaintainence_Async()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region 'Database stuff

End Class
