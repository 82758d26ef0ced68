' Provides a shared base dialog for editing one model entity at a time, with stepping through a
' list of entities, copying to scenarios, undo and restoring from backups. SetModelEntity commits
' pending edits on the outgoing entity and opens a new UserEdit record for the incoming one. It
' then calls the derived hooks SetModelEntity_EntitySpecificPortion and
' ReadFormDataFromEntity_EntitySpecificPortion to fill the controls, while WriteFormDataToEntity
' pushes control values back. Every close passes through FormClosing, which uses
' m_CancelOrCancelComboClicked and the CancelCombo selection to choose between keeping edits,
' undoing the newest UserEdit, or undoing back to lastUserEditIndexToUndo.
Imports BaseClasses

Friend Class EditRunEntityForm
    Inherits FormWithScenarioSelection

    ''' <summary>
    ''' Set through NewEntityFlag, which also disables DeleteButton. SetModelEntity copies it into
    ''' each new UserEdit, so it must be set before the entity is loaded.
    ''' </summary>
    Private m_NewEntityFlag As Boolean = False
    ''' <summary>
    ''' Becomes True only in FormClosed and is read through IsClosed.
    ''' </summary>
    Private m_IsClosed As Boolean = False
    ''' <summary>
    ''' Replaced on every SetModelEntity call with a record for the incoming entity. UpdateUserEdit
    ''' stamps its final name and end time.
    ''' </summary>
    Protected m_UserEdit As UserEdit
    ''' <summary>
    ''' True while SetModelEntity loads an entity, so CopyToAllScenariosButton_Click ignores clicks
    ''' raised during loading.
    ''' </summary>
    Private m_Initialising As Boolean = False

    Private m_UnitsLabel As UnitsLabel

    Protected commonPropertiesColor As Color = SystemColors.Info


    ''' <summary>
    ''' True only while ReadFormDataFromEntity runs, so derived forms can tell control changes made
    ''' by loading apart from user input.
    ''' </summary>
    Protected m_ReadingFormDataFromEntity As Boolean = False

    Protected Sub New()
        MyBase.New()
        InitializeComponent()

        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)
        ' Mono's button sets its DialogResult before its Click handler runs, and Mono's setter closes the dialog at once; there DeleteButton_Click sets OK itself.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then DeleteButton.DialogResult = DialogResult.None

        ' Starts empty. Its order sets the next/previous order, the navigation menu order, and
        ' which entity is shown after a delete.
        m_GUIEntities = New List(Of EntityInModel)
    End Sub
    Private m_GUIEntities As List(Of EntityInModel)
    Public ReadOnly Property GUIEntities() As List(Of EntityInModel)
        Get
            Return m_GUIEntities
        End Get
    End Property

    ''' <summary>
    ''' Captured by TakeNoteOfCountOfGuiEntitiesAtStartOfEdits. CancelCombo_DropDown offers the "all
    ''' edits" choices only when it is above 1.
    ''' </summary>
    Private m_CountOfGuiEntitiesAtStartOfEdits As Integer
    ''' <summary>
    ''' Lowest index in the model's UserEdits that UndoAllUserEdits walks down to. It stays 0,
    ''' meaning every entry, until ResetUserUndo sets it.
    ''' </summary>
    Private lastUserEditIndexToUndo As Integer

    Friend Sub TakeNoteOfCountOfGuiEntitiesAtStartOfEdits()
        m_CountOfGuiEntitiesAtStartOfEdits = Me.GUIEntities.Count
    End Sub

    Friend Overrides Sub SetModelEntity(ByVal NewGuiEntity As EntityInModel)
        Try
            m_Initialising = True
            If MyModelEntity IsNot Nothing Then
                ' The commit must run before the base switches MyModelEntity, or the outgoing
                ' entity's form values would be written onto the incoming one.
                Call CommitGUIEntityChanges()
            End If

            MyBase.SetModelEntity(NewGuiEntity)

            ' Clearing the source makes RestoreFromBackupCombo_DropDown reload the previous
            ' versions the next time the list opens.
            RestoreFromBackupCombo.DataSource = Nothing

            ' Passing Nothing still commits the outgoing entity and clears the base's entity, but
            ' loads nothing.
            If NewGuiEntity Is Nothing Then
                m_Initialising = False
                Exit Sub
            End If

            m_UnitsLabel = New UnitsLabel(False)
            m_UnitsLabel.IsMetric = UseMetricUnits
            m_UnitsLabel.IsCalendarDayInCharts = ParentModel.UseProdPerCalDayInDeclineChart

            ' Each entity visited gets its own UserEdit, so moving between entities adds one
            ' record per visit to the model's undo list.
            m_UserEdit = New UserEdit(NewGuiEntity)
            m_UserEdit.NewlyCreatedEntityFlag = NewEntityFlag
            m_UserEdit.SubmitGroupToDbForUndoChanges()

            ' Restore numbering starts again at the first previous version for each entity loaded.
            m_PreviousVersionNumberToBeRestored = 0

            Dim editableScenarioCount As Integer = ParentModel.CountOfEditableScenarios
            ' With three scenarios of which two are editable, the button is enabled and reads
            ' "active scenarios". With three of three it reads "all scenarios". With one editable
            ' scenario it is disabled.
            If EditingMultiScenarioRun And editableScenarioCount > 1 Then
                CopyToAllScenariosButton.Enabled = True
                If editableScenarioCount = ParentModel.Scenarios.Count Then
                    CopyToAllScenariosButton.Text = "Copy to all scenarios"
                Else
                    CopyToAllScenariosButton.Text = "Copy to active scenarios"
                End If
            Else
                CopyToAllScenariosButton.Enabled = False
            End If

            ' Both base hook versions raise error 7000, so every derived form must override them.
            ' Setup runs before the shared read.
            Call SetModelEntity_EntitySpecificPortion()

            Call ReadFormDataFromEntity()

            ' The model is marked unsaved as soon as an entity is loaded, even if nothing is then
            ' changed.
            MyModelEntity.ParentModel.ChangesMadeButNotSaved = True

            m_Initialising = False
        Catch ex As Exception
            ' Any failure while loading is reported and the form closes.
            Call ErrorsFromGUI(True, ex, "", Nothing)
            Call Me.Close()
        End Try
    End Sub

    Protected Overrides Sub ParentModel_ActiveScenarioChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me.IsDisposed Then Exit Sub

            MyBase.ParentModel_ActiveScenarioChanged(sender, e)

            ' After the base has switched scenarios, the controls are refilled from the newly
            ' active scenario's values.
            Call ReadFormDataFromEntity()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
            Try
                Call ShutdownAfterException()
            Catch
            End Try
        End Try
    End Sub

    Protected Overrides Sub ParentModel_ActiveScenarioChanging(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            If ParentModel Is Nothing OrElse ParentModel.IsClosing Then
                Exit Sub
            End If

            ' Control values are written before the switch, so they land in the scenario being
            ' left rather than the incoming one.
            Call WriteFormDataToEntity()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
            ' If the write fails on a visible form, the switch is cancelled so the user can
            ' correct input. A hidden or disposed form is shut down instead.
            If Me.Visible = False Or Me.IsDisposed Then
                Try
                    Call ShutdownAfterException()
                Catch
                    'Don't think we can do anything here.
                End Try
            Else
                e.Cancel = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the form into the entity only while its approval status is at or below Working. A
    ''' pending cancel flag is consumed here once: it is cleared and nothing is written. A deleted
    ''' entity is skipped. Otherwise the values are written, the UserEdit is stamped, and change
    ''' notification goes out. User-action-completed is raised only for a modeless form.
    ''' </summary>
    Friend Sub CommitGUIEntityChanges()

        If MyModelEntity.ApprovalStatus <= EntityInModel.ApprovalStates.Working Then
            If Me.DialogResult = Windows.Forms.DialogResult.Cancel Or m_CancelOrCancelComboClicked Then
                m_CancelOrCancelComboClicked = False
                Exit Sub
            End If

            If MyModelEntity.IsDeleted Then
                Exit Sub
            End If

            WriteFormDataToEntity()
            UpdateUserEdit()

            MyModelEntity.NotifyPropertyChanged("CommitGUIEntityChanges")

            MyModelEntity.ParentModel.ChangesMadeButNotSaved = True

            If Me.Modal = False Then
                MyModelEntity.ParentModel.RaiseUserActionCompletedEvent(Me)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Called before every commit and undo, so the record holds the entity's latest name and the
    ''' time the edit ended.
    ''' </summary>
    Protected Sub UpdateUserEdit()
        m_UserEdit.NewObjectName = MyModelEntity.Name
        m_UserEdit.TimeAtEndOfEdit = Now()
    End Sub

    ''' <summary>
    ''' The base version does nothing. Unlike the two read hooks, leaving it unoverridden raises no
    ''' error.
    ''' </summary>
    Friend Overridable Sub WriteFormDataToEntity()

    End Sub

    ''' <summary>
    ''' Fills the controls and sets the navigation buttons from the entity's place in GUIEntities.
    ''' With three entities, index 0 disables Previous, index 2 disables Next, and index 1 enables
    ''' both. A single entity disables both buttons.
    ''' </summary>
    Friend Sub ReadFormDataFromEntity()
        m_ReadingFormDataFromEntity = True

        Call ReadFormDataFromEntity_EntitySpecificPortion()

        ' Derived forms assign this field to their own remarks box. While it is Nothing, remarks
        ' are neither shown nor saved by the base.
        If m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject IsNot Nothing Then
            m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject.Text = MyModelEntity.Remarks.ToString
        End If

        Dim IndexOfCurrentEntity As Integer = GUIEntities.IndexOf(MyModelEntity)
        If IndexOfCurrentEntity = 0 Then
            PreviousEntityButton.Enabled = False
        Else
            PreviousEntityButton.Enabled = True
        End If

        If IndexOfCurrentEntity = GUIEntities.Count - 1 Then
            NextEntityButton.Enabled = False
        Else
            NextEntityButton.Enabled = True
        End If

        UpdateFormTextProperty()

        m_ReadingFormDataFromEntity = False

        ' The cursor is reset after loading because navigation and deletion set the wait cursor
        ' before reaching here.
        Dim Cursor As Cursor = Cursors.Default
        Call SetMicePointers(Cursor)

    End Sub

    Protected Overridable Sub ReadFormDataFromEntity_EntitySpecificPortion()
        Err.Raise(7000, "", "Should always be overriden. Contact Evvezo")
    End Sub

    Friend Overridable Sub SetModelEntity_EntitySpecificPortion()
        Err.Raise(7000, "", "Should always be overriden. Contact Evvezo")
    End Sub

    ''' <summary>
    ''' Returns the entity's Name, or defaultText (empty unless given) when the entity is Nothing.
    ''' </summary>
    Friend Function GetEntityNameOrDefault(ByVal entityValue As EntityInModel, Optional ByVal defaultText As String = "") As String

        If Not entityValue Is Nothing Then
            GetEntityNameOrDefault = entityValue.Name
        Else
            GetEntityNameOrDefault = defaultText
        End If

    End Function

    ''' <summary>
    ''' Delegates to ParentModel, which holds the unit setting. The two multipliers pass through
    ''' unchanged.
    ''' </summary>
    Friend Function ConvertFromFieldToGuiUnitsString(ByVal Value As Double, Optional ByVal PhyQuantity As PhysicalQuantityList = PhysicalQuantityList.ftOther, Optional ByVal MetricMultiplier As Double = 1, Optional ByVal FieldMultiplier As Double = 1) As String
        Return ParentModel.ConvertFromFieldToGuiUnitsString(Value, PhyQuantity, MetricMultiplier, FieldMultiplier)
    End Function

    Friend Function ConvertFromFieldToGuiUnitsDbl(ByVal Value As Double, ByVal PhyQuantity As PhysicalQuantityList, Optional ByVal MetricMultiplier As Double = 1, Optional ByVal FieldMultiplier As Double = 1) As Double
        Return ParentModel.ConvertFromFieldToGuiUnitsDbl(Value, PhyQuantity, MetricMultiplier, FieldMultiplier)
    End Function

    ''' <summary>
    ''' The multipliers are ByRef, so any value ParentModel writes to them reaches the caller.
    ''' </summary>
    Friend Function ConvertFromGuiStringToFieldUnits(ByVal Value As String, ByVal PhyQuantity As PhysicalQuantityList, Optional ByRef MetricMultiplier As Double = 1, Optional ByRef FieldMultiplier As Double = 1) As Double
        Return ParentModel.ConvertFromGuiStringToFieldUnits(Value, PhyQuantity, MetricMultiplier, FieldMultiplier)
    End Function

    Protected Overrides Sub ActOnGuiNeedsUpdating(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Does nothing once a close is under way, meaning DialogResult is no longer None, once
            ' the form is disposed, or once its entity is deleted (Delete keeps the result None on Mono).
            If Me.IsDisposed = True Or Me.DialogResult <> Windows.Forms.DialogResult.None OrElse MyModelEntity.IsDeleted Then Exit Sub

            '2021 - rather than closing, we want to continue to show the form, but read in whatever the user has changed.
            Call ReadFormDataFromEntity()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Public Property UnitsLabel() As UnitsLabel
        Get
            UnitsLabel = m_UnitsLabel
        End Get
        Set(ByVal Value As UnitsLabel)
            m_UnitsLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' Moving goes through SetModelEntity, so the current entity's edits are committed first. At
    ''' the last entity nothing happens. Example: with four entities at index 1, index 2 is loaded.
    ''' With no entity loaded, the first in the list is loaded.
    ''' </summary>
    Protected Sub SetToNextGUIEntity()
        If Not MyModelEntity Is Nothing Then
            Dim currentIndex As Integer
            currentIndex = GUIEntities.IndexOf(MyModelEntity)
            If currentIndex < GUIEntities.Count - 1 Then
                SetModelEntity(GUIEntities(currentIndex + 1))
            End If
        Else
            SetModelEntity(GUIEntities(0))
        End If
    End Sub

    ''' <summary>
    ''' Mirror of SetToNextGUIEntity. At index 0 nothing happens, and with no entity loaded the
    ''' first is loaded.
    ''' </summary>
    Protected Sub SetToPreviousGUIEntity()
        If Not MyModelEntity Is Nothing Then
            Dim currentIndex As Integer
            currentIndex = GUIEntities.IndexOf(MyModelEntity)
            If currentIndex > 0 Then
                SetModelEntity(GUIEntities(currentIndex - 1))
            End If
        Else
            SetModelEntity(GUIEntities(0))
        End If
    End Sub

    ''' <summary>
    ''' Linear search that returns the first entity with that exact name, so duplicate names always
    ''' resolve to the earliest one. Returns Nothing when there is no match.
    ''' </summary>
    Private Function FindGUIEntityByName(ByVal nameToSearchFor As String) As EntityInModel
        For Each entity As EntityInModel In GUIEntities
            If entity.Name = nameToSearchFor Then
                Return entity
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Example: with five UserEdits already present, the index becomes 5. After two more edits at
    ''' indices 5 and 6, UndoAllUserEdits undoes 6 then 5 and leaves the first five alone. With an
    ''' empty GUIEntities list the index is left as it was.
    ''' </summary>
    Public Sub ResetUserUndo()
        If GUIEntities.Count > 0 Then
            '----------------------------------------------------------------------------------------------'Sets the lowest index that can be undone to the count of items in UserEdits. This is appropriate
            'given that the number of UserEdits has just been reset to 0.
            lastUserEditIndexToUndo = GUIEntities(0).ParentModel.UserEdits.Count
        End If
    End Sub

    Friend Overrides Sub UpdateFormTextProperty()
        MyBase.UpdateFormTextProperty()
        Dim myType As System.Type
        myType = MyModelEntity.GetType
        ' For a Categorisation entity the title starts with "Edit Categorisation Properties - "
        ' before the base title. A status above Working is appended in brackets.
        Me.Text = "Edit " & myType.Name & " Properties - " & Me.Text
        If MyModelEntity.ApprovalStatus > EntityInModel.ApprovalStates.Working Then
            Me.Text &= "  (" & MyModelEntity.ApprovalStatus.ToString & ")"
        End If
    End Sub

    Protected Sub EntityName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim NameFieldTextBox As Windows.Forms.TextBox
        Try
            NameFieldTextBox = CType(sender, System.Windows.Forms.TextBox)

            ' The check compares trimmed text with the name, but the untrimmed text is stored.
            ' Example: "  A" against the name "A" exits and changes nothing.
            If Trim(NameFieldTextBox.Text) = MyModelEntity.Name Then Exit Sub

            MyModelEntity.Name = NameFieldTextBox.Text

            Call UpdateFormTextProperty()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)

        End Try
    End Sub

#Region "Constructor, GUI Shortcut methods, methods to merge GUI and underlying data"

    Protected Overridable Sub RemarksTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject.Validating
        Try
            ' Remarks are stored as a new StringBuilder each time the box validates.
            Me.MyModelEntity.Remarks = New System.Text.StringBuilder(m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject.Text)
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)

        End Try
    End Sub

    ''' <summary>
    ''' On failure, DialogResult goes back to None so the dialog stays open for the user to fix the
    ''' input.
    ''' </summary>
    Protected Overridable Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            If Me.MyModelEntity Is Nothing Then Exit Sub
            Call CommitGUIEntityChanges()

        Catch ex As Exception
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Protected WithEvents m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Set by the Cancel button, by CancelCombo and by a "do not save" answer.
    ''' CommitGUIEntityChanges clears it when it skips the write, and FormClosing reads it to pick
    ''' the undo branch.
    ''' </summary>
    Private m_CancelOrCancelComboClicked As Boolean


    Private Sub Cancel_Buttons_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            ' Set before Close so FormClosing takes the undo branch and not the save prompt.
            m_CancelOrCancelComboClicked = True
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub
    Friend Sub UndoCurrentUserEdit()
        UpdateUserEdit()
        ' Undoes only the newest entry in the model's UserEdits list, whichever entity it belongs
        ' to.
        MyModelEntity.ParentModel.UserEdits(MyModelEntity.ParentModel.UserEdits.Count - 1).Undo()
    End Sub

    Friend Sub UndoAllUserEdits()
        UpdateUserEdit()
        ' Undoes newest first, down to lastUserEditIndexToUndo inclusive. Example: with 7 entries
        ' and the index at 5, entries 6 then 5 are undone. If the index is at or above the count,
        ' nothing is undone.
        For Ctr As Integer = MyModelEntity.ParentModel.UserEdits.Count - 1 To lastUserEditIndexToUndo Step -1
            MyModelEntity.ParentModel.UserEdits(Ctr).Undo()
        Next Ctr
    End Sub

    ''' <summary>
    ''' Runs for every close path. A DialogResult of OK means the close is already settled, so the
    ''' method returns at once. It then sets OK itself before doing anything else, so a later pass
    ''' through this handler also returns at once, unless the user keeps the form open.
    ''' </summary>
    Private Sub EditRunEntityForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Me.DialogResult = Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK

            If m_CancelOrCancelComboClicked Then
                ' CancelCombo items are 0 undo current and exit, 1 undo without exiting, then
                ' either two "all edits" items or one "reset" item. With four items, index 3
                ' undoes all and returns Cancel, and index 2 undoes all but keeps OK. With three
                ' items, index 2 matches the first case. When the combo holds no items and nothing
                ' is selected, both sides are -1, so the first case runs. Any other index undoes
                ' the newest edit.
                Select Case CancelCombo.SelectedIndex
                    Case CancelCombo.Items.Count - 1
                        Call UndoAllUserEdits()
                        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Case 2
                        Call UndoAllUserEdits()
                    Case Else
                        UndoCurrentUserEdit()
                End Select
            Else
                ' Only an entity exactly at Working status prompts. Other statuses close without
                ' writing or undoing here.
                If MyModelEntity.ApprovalStatus = EntityInModel.ApprovalStates.Working Then
                    'Required to prevent problem whereby control does not loose focus, so value remains in text box. Particularly relevent
                    'when dialgo was launched with ShowDialog().
                    Dim Ctl As Control
                    For Each Ctl In Me.Controls
                        If Not Ctl.Focused Then
                            Ctl.Focus()
                            Exit For
                        End If
                    Next Ctl

                    ' Any answer other than Cancel or DoNotSave leaves DialogResult at OK and the
                    ' edits in the entity.
                    Select Case EvvezoTaskDialog.ShowConfirmEditDialog(Me, "Do you want to save the current edits on " & MyModelEntity.Name & "?")
                        Case EvvezoTaskDialog.TaskDialogResult.Cancel
                            ' Keeps the form open. DialogResult goes back to None so a later close
                            ' prompts again.
                            e.Cancel = True
                            Me.DialogResult = Windows.Forms.DialogResult.None

                        Case EvvezoTaskDialog.TaskDialogResult.DoNotSave
                            ' The flag makes any later CommitGUIEntityChanges skip writing the
                            ' form over the undone state.
                            m_CancelOrCancelComboClicked = True
                            UndoCurrentUserEdit()
                    End Select
                End If
            End If

        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub EditRunEntityForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        m_IsClosed = True
    End Sub

    ' Mono validates every control whenever a form closes, also when the closed dialog is closed
    ' again without its entity; Windows validates none then.
    Public Overrides Function ValidateChildren() As Boolean
        ' OrElse means no control is validated when there is no entity, and True is returned so
        ' the close goes ahead.
        Return MyModelEntity Is Nothing OrElse MyBase.ValidateChildren()
    End Function

#End Region 'Constructor, GUI Shortcut methods, methods to merge GUI and underlying data

#Region "SetToNextGUIEntity, SetToPreviousGUIEntity, NavigateToSpecifiedGUIEntity"

    ''' <summary>
    ''' Categorisation entities get the Stop icon. No is the default button, and answering No sets
    ''' None so the button's own result does not close the form. After a delete, if other entities
    ''' remain, the next in list order is loaded and the form stays open. Deleting the only entity
    ''' closes with OK.
    ''' </summary>
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Try
            Dim currentIndex As Integer


            Dim iconType As MessageBoxIcon
            If TypeOf MyModelEntity Is Categorisation Then
                iconType = MessageBoxIcon.Stop
            Else
                iconType = MessageBoxIcon.Exclamation
            End If
            Dim entityToDelete As EntityInModel
            If EvvezoTaskDialog.EvvezoMessageBox.Show("Do you wish to delete '" & MyModelEntity.Name & "'?", "Confirm Delete", MessageBoxButtons.YesNo, iconType, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Me.DialogResult = DialogResult.None
                Exit Sub
            End If

            SetMicePointers(Cursors.WaitCursor)

            entityToDelete = MyModelEntity
            currentIndex = Me.GUIEntities.IndexOf(entityToDelete)
            Dim myModel As Model

            myModel = entityToDelete.ParentModel
            entityToDelete.Delete(Nothing)
            myModel.RaiseUserActionCompletedEvent(Me)

            If Me.GUIEntities.Count > 1 Then
                'Remove the entity from the list of GUIEntities. This is the list that determines the order in which the objects in the Name combo are listed.
                '--- As of 19/6/2018, this combo has now been replaced with next and previous buttons. 
                GUIEntities.Remove(entityToDelete)
                ' Example: deleting index 2 of three leaves two entities. Index 2 is then out of
                ' range, so the first entity is shown.
                If currentIndex >= Me.GUIEntities.Count Then currentIndex = 0
                ' SetModelEntity first tries to commit the deleted entity, which
                ' CommitGUIEntityChanges skips because IsDeleted is set.
                Me.SetModelEntity(Me.GUIEntities(currentIndex))
                Me.DialogResult = DialogResult.None
            Else
                Me.DialogResult = DialogResult.OK
            End If

            entityToDelete = Nothing
            SetMicePointers(Cursors.Default)
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Protected Sub CopyToAllScenariosButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToAllScenariosButton.Click
        Try
            If m_Initialising Then Exit Sub

            If Not Me.EditingMultiScenarioRun Then Exit Sub

            ' The form is written first so the current scenario entity holds the values that are
            ' then copied.
            Call WriteFormDataToEntity()

            Dim Scenario As Entity
            Dim SuccessMsg As String
            ' Copies from this form's scenario entity to every other editable scenario. The
            ' current one is skipped by reference.
            For Each Scenario In MyModelEntity.GetEditableScenarioEntities
                If Scenario IsNot MyScenarioEntity Then
                    Me.MyScenarioEntity.CopySettingsTo(Scenario)
                End If
            Next Scenario

            If ParentModel.CountOfEditableScenarios = ParentModel.Scenarios.Count Then
                SuccessMsg = "Successfully copied entries to all Scenarios."
            Else
                SuccessMsg = "Successfully copied entries to all Scenarios that are active for editing."
            End If

            EvvezoTaskDialog.EvvezoMessageBox.Show(SuccessMsg, "Copy Completed", MessageBoxButtons.OK)

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub PreviousEntityButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousEntityButton.Click
        Try
            SetToPreviousGUIEntity()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub NextEntityButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextEntityButton.Click
        Try
            SetToNextGUIEntity()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub NavigationContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles NavigationContextMenu.Opening
        Try
            ' The menu is rebuilt on every opening, so it always matches GUIEntities and marks the
            ' loaded entity as checked.
            NavigationContextMenu.Items.Clear()
            Dim menuItem As System.Windows.Forms.ToolStripMenuItem
            For Each modelEntity As EntityInModel In GUIEntities
                menuItem = New System.Windows.Forms.ToolStripMenuItem(modelEntity.Name, Nothing, AddressOf Me.NavigateToSpecifiedGUIEntity)
                NavigationContextMenu.Items.Add(menuItem)
                If modelEntity Is MyModelEntity Then
                    menuItem.Checked = True
                End If
            Next
            NavigationContextMenu.Show()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub NavigateToSpecifiedGUIEntity(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim clickedItem As ToolStripMenuItem
            clickedItem = CType(sender, ToolStripMenuItem)
            ' Lookup is by menu text, so with duplicate names the first matching entity is loaded.
            SetModelEntity(FindGUIEntityByName(clickedItem.Text))
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

#End Region 'SetToNextGUIEntity, SetToPreviousGUIEntity, NavigateToSpecifiedGUIEntity


#Region "Backup related"

    ''' <summary>
    ''' Index into the model's previous versions. SetModelEntity resets it to 0, the backup combo
    ''' sets it, and each restore adds 1, so repeated button presses step through successive
    ''' versions: 0, then 1, then 2.
    ''' </summary>
    Private m_PreviousVersionNumberToBeRestored As Integer
    Public ReadOnly Property PreviousVersionNumberToBeRestored() As Integer
        Get
            PreviousVersionNumberToBeRestored = m_PreviousVersionNumberToBeRestored
        End Get
    End Property

    Public Property NewEntityFlag() As Boolean
        Get
            Return m_NewEntityFlag
        End Get
        Set(ByVal value As Boolean)
            m_NewEntityFlag = value
            ' A new entity cannot be deleted from this form.
            Me.DeleteButton.Enabled = Not value
        End Set
    End Property

#End Region 'Backup related

#Region "BaseClasses"

    Public ReadOnly Property IsClosed() As Boolean
        Get
            Return m_IsClosed
        End Get
    End Property

#End Region 'BaseClasses


    Private Sub EditRunEntityForm_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Only a delta of exactly 120 or -120 moves: a positive notch goes to the next entity
            ' and a negative one to the previous. Larger or fractional deltas are ignored.
            If e.Delta = 120 Then
                Call SetToNextGUIEntity()
            ElseIf e.Delta = -120 Then
                Call SetToPreviousGUIEntity()
            End If
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub RestoreFromBackUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreFromBackUpButton.Click
        Try
            RestoreFromPreviousVersionNumber()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub RestoreFromPreviousVersionNumber()
        ' The entity restores itself and returns the message shown to the user. The index then
        ' advances for the next restore.
        Dim msg As String = MyModelEntity.RestorePropertiesFromPreviousVersion(PreviousVersionNumberToBeRestored)
        EvvezoTaskDialog.ShowInformationMessage(Me, msg, "", "", "")
        m_PreviousVersionNumberToBeRestored += 1
    End Sub


    Private Sub CancelCombo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelCombo.DropDown
        Try
            If MyModelEntity Is Nothing Then Exit Sub

            ' Items are rebuilt on every drop-down so they carry the current entity's name. This
            ' also fixes the index layout that FormClosing relies on.
            CancelCombo.Items.Clear()

            CancelCombo.Items.Add("Undo current edits on " & MyModelEntity.Name & " and exit")
            CancelCombo.Items.Add("Undo current edits on " & MyModelEntity.Name & " without exiting")
            If m_CountOfGuiEntitiesAtStartOfEdits > 1 Then
                CancelCombo.Items.Add("Undo all edits and exit")
                CancelCombo.Items.Add("Undo all edits, reset default layouts and exit")
            Else
                CancelCombo.Items.Add("Undo current edits, reset default layouts and exit")
            End If
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub CancelCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelCombo.SelectionChangeCommitted
        Try
            Select Case CancelCombo.SelectedIndex
                ' Undoes the newest edit and reloads the same entity. The flag stops the reload's
                ' commit from writing the form's stale values over the undone state.
                Case 1
                    Call UndoCurrentUserEdit()
                    m_CancelOrCancelComboClicked = True
                    Call SetModelEntity(MyModelEntity)
                    ' Cleared here as well, because CommitGUIEntityChanges clears it only for
                    ' entities at or below Working.
                    m_CancelOrCancelComboClicked = False
                Case 0, 2, 3 'The code must set m_CancelOrCancelComboClicked otherwise, when 'restore from backup' is selected, the data are read from the form on closure.
                    m_CancelOrCancelComboClicked = True
                    Me.DialogResult = DialogResult.Cancel
                    Me.Close()
            End Select
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the combo's font from before its first drop-down, so the smaller drop-down font can be
    ''' swapped back when the list closes.
    ''' </summary>
    Private m_BackupComboBoxDropDownFont_Collapsed As Font

    Private ReadOnly Property BackupComboBoxDesignFont() As Font
        Get
            Return m_BackupComboBoxDropDownFont_Collapsed
        End Get
    End Property

    Private Sub RestoreFromBackupCombo_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreFromBackupCombo.DropDown
        Try
            With RestoreFromBackupCombo
                ' Captured only on the first drop-down, so later openings do not overwrite it with
                ' the drop-down font.
                If Me.BackupComboBoxDesignFont Is Nothing Then m_BackupComboBoxDropDownFont_Collapsed = .Font
                .Font = SystemFonts.MessageBoxFont

                ' Versions load once per entity, because SetModelEntity clears the data source.
                ' Both conditions are evaluated because And does not short-circuit.
                If .DataSource Is Nothing And MyModelEntity.ParentModel(False) IsNot Nothing Then
                    .DataSource = MyModelEntity.ParentModel(False).GetPreviousVersions
                    .DisplayMember = "DateLastModified"
                End If
            End With
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub RestoreFromBackupCombo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreFromBackupCombo.DropDownClosed
        Try
            RestoreFromBackupCombo.Font = m_BackupComboBoxDropDownFont_Collapsed
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub RestoreFromBackupCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreFromBackupCombo.SelectionChangeCommitted
        Try
            With RestoreFromBackupCombo
                ' AndAlso binds looser than And, so the count check runs only when the index is
                ' non-negative and a source exists. The list position becomes the version number.
                If .SelectedIndex >= 0 And .DataSource IsNot Nothing AndAlso .SelectedIndex < CType(.DataSource, System.Collections.IList).Count Then
                    m_PreviousVersionNumberToBeRestored = RestoreFromBackupCombo.SelectedIndex
                    RestoreFromPreviousVersionNumber()
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub EditRunEntityForm_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Try
            ' The cursor is reset once the form is first shown, after any wait cursor set during
            ' loading.
            SetMicePointers(Cursors.Default)
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
End Class
