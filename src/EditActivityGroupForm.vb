' Provides the editor for an activity group: model-level settings (name, project, overriding
' project group, cash flow, currency), scenario-level settings (start and end dates, cost), and a
' grid of member activities with their linkage and lag to the group. Entity values reach the
' controls in ReadFormDataFromEntity_EntitySpecificPortion, and edits go back through the
' Validating, SelectedIndexChanged and CellValueChanged handlers. Each handler ends with
' RaiseUserActionCompletionEvents, or reports the error and calls the _WithExceptionHandling
' variant. SetUpComboBoxes has to run before the read so the combo boxes already hold the entries
' being selected. The m_initialising and m_ReadingFormDataFromEntity flags keep values set by code
' from being written back to the entity.
Option Strict Off
Option Explicit On

Friend Class EditActivityGroupForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' True only while the constructor runs InitializeComponent, so change handlers that fire while
    ''' the designer sets control values exit instead of touching an entity that is not yet
    ''' assigned.
    ''' </summary>
    Private m_initialising As Boolean

    Public Sub New()

        MyBase.New()

        m_initialising = True

        'Call to Windows Form Designer
        InitializeComponent()

        'Apply OS fonts
        FormTools.ApplyOSFontFiltered(Me, New Control() {NextEntityButton, PreviousEntityButton})

        'Fin del init
        m_initialising = False

        ' Gives the base form a reference to this form's remarks box, through a field that the
        ' base class declares.
        m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox

        'Set the formats found in the application object:
        StartDatePicker.CustomFormat = FutureApp.StoredDateAndTimeFormat
        ' All four date displays share the application's stored format, so the pickers and the
        ' grid's date columns show dates the same way.
        EndDatePicker.CustomFormat = FutureApp.StoredDateAndTimeFormat
        StartDateColumn.DefaultCellStyle.Format = FutureApp.StoredDateAndTimeFormat
        CompletionDateColumn.DefaultCellStyle.Format = FutureApp.StoredDateAndTimeFormat

        'Assign event handlers.
        AddHandler NameOfChangeBox.Validating, New System.ComponentModel.CancelEventHandler(AddressOf EntityName_Validating)

    End Sub

    ''' <summary>
    ''' Returns the scenario-specific entity held by the base form, converted to
    ''' ActivityGroupProperties; with Option Strict Off a wrong type fails only at run time.
    ''' </summary>
    Public ReadOnly Property MyActivityGroupProperties() As ActivityGroupProperties
        Get
            Return MyScenarioEntity
        End Get
    End Property

    ''' <summary>
    ''' Returns the base form's model entity, converted to ActivityGroup in the same late-bound way.
    ''' </summary>
    Public ReadOnly Property MyActivityGroup() As ActivityGroup
        Get
            Return MyModelEntity
        End Get
    End Property


    ''' <summary>
    ''' The model flag decides whether the user sees the overriding project group label, combo box
    ''' and info label. The combo boxes are filled here, ahead of any read, and the common-property
    ''' controls get the shared colour.
    ''' </summary>
    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()


        If MyModelEntity.ParentModel.ShowProjectGroupOverridingControlsToUser Then
            ProjectGroupLabel.Visible = True
            ProjectGroupOverridingComboBox.Visible = True
            ProjectGroupInfoLabel.Visible = True
        Else
            ProjectGroupLabel.Visible = False
            ProjectGroupOverridingComboBox.Visible = False
            ProjectGroupInfoLabel.Visible = False
        End If

        SetUpComboBoxes()


        NameOfChangeBox.BackColor = commonPropertiesColor
        CashFlowComboBox.BackColor = commonPropertiesColor
        currencyComboBox.BackColor = commonPropertiesColor

        ProjectsComboBox.BackColor = commonPropertiesColor
        ProjectGroupOverridingComboBox.BackColor = commonPropertiesColor

    End Sub

    ''' <summary>
    ''' Removes the page only if it is present, so calling this twice is harmless.
    ''' </summary>
    Private Sub RemoveTabPageIfNecessary(ByVal TabPageToRemove As TabPage)
        If TabControl1.TabPages.Contains(TabPageToRemove) Then
            TabControl1.TabPages.Remove(TabPageToRemove)
        End If
    End Sub
    ''' <summary>
    ''' Inserts the page at Index only if it is absent, which keeps a page from being added twice.
    ''' </summary>
    Private Sub InsertTabPageIfNecessary(ByVal TabPageToInsert As TabPage, ByVal Index As Integer)
        If Not TabControl1.TabPages.Contains(TabPageToInsert) Then
            ' Reading Handle forces the native tab control to be created before the insert;
            ' WinForms tab controls can ignore Insert while they have no handle.
            Dim forceCreateHandle As IntPtr = TabControl1.Handle 'Needed. See http://www.vbforums.com/showthread.php?t=515327
            TabControl1.TabPages.Insert(Index, TabPageToInsert)
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds every list from the parent model, clearing each first so repeated calls do not
    ''' duplicate entries.
    ''' </summary>
    Private Sub SetUpComboBoxes()

        Dim mdl As Model = MyModelEntity.ParentModel

        'Fill the currencyComboBox:
        currencyComboBox.Items.Clear()
        For Each Crrncy As String In mdl.Currencies
            currencyComboBox.Items.Add(Crrncy)
        Next

        'Fill the cashFlowComboBox:
        CashFlowComboBox.Items.Clear()
        For Each cshflw As String In mdl.CashFlows
            CashFlowComboBox.Items.Add(cshflw)
        Next

        Utilities.FillProjectComboBox(ProjectsComboBox, ProjectLabel, mdl)

        Utilities.FillProjectGroupComboBox(ProjectGroupOverridingComboBox, ProjectGroupLabel, mdl)

        ' Both link columns offer the same two strings, which must equal the LinkageToGroup member
        ' names because CellValueChanged parses them back with Enum.Parse.
        With CType(ActivitiesDataGridView.Columns(StartLinkColumn.Index), DataGridViewComboBoxColumn)
            .Items.Clear()
            .Items.AddRange(New Object() {"ToGroupStart", "ToGroupEnd"})
        End With

        With CType(ActivitiesDataGridView.Columns(CompletionLinkColumn.Index), DataGridViewComboBoxColumn)
            .Items.Clear()
            .Items.AddRange(New Object() {"ToGroupStart", "ToGroupEnd"})
        End With

    End Sub

    ''' <summary>
    ''' Copies the entity into the controls: model properties first, then scenario properties, then
    ''' one grid row for each member activity.
    ''' </summary>
    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()

        'Read the properties of the model entity that are displayed in this form:
        With MyActivityGroup
            NameOfChangeBox.Text = .Name

            ' An empty string stands for no project, the same sentinel that
            ' ProjectsComboBox_Validating turns back into Nothing.
            If .Project Is Nothing Then
                ProjectsComboBox.SelectedItem = ""
            Else
                ProjectsComboBox.SelectedItem = .Project.Name
            End If

            If .ProjectGroupOverriding Is Nothing Then
                ProjectGroupOverridingComboBox.SelectedItem = ""
            Else
                ProjectGroupOverridingComboBox.SelectedItem = .ProjectGroupOverriding.Name
            End If

            CashFlowComboBox.Text = .CashFlowName

            currencyComboBox.Text = .CurrencyUnit

        End With
        ' Holds the names of activities that can still be assigned, and is shared by every row's
        ' activity drop-down.
        Dim WellListOneAvbl() As Object
        Dim WlCount As Integer


        'Display end date, implementation date and completion work for the activity group's activities
        With MyActivityGroupProperties

            StartDatePicker.Value = .ImplementationDate

            EndDatePicker.Value = .TerminationDate

            ' Cost is shown in millions: a stored 2,500,000 appears as "2.5", and
            ' CostTextBox_Validating multiplies by 1.0E+06 when saving.
            CostTextBox.Text = (.Cost / 1.0E+06).ToString

            ' When a work sequence supplies the implementation work, the date and cost box is
            ' disabled and its caption names that sequence, so these values cannot be edited here.
            If .ImplementationWork Is Nothing Then
                DateCostGroupBox.Text = "Date and Cost"
                DateCostGroupBox.Enabled = True
            Else
                DateCostGroupBox.Text = "Date and Cost set in " & .ImplementationWork.ParentSequenceProperties.WorkSequence.Name
                DateCostGroupBox.Enabled = False
            End If

        End With

        Dim swlist = ParentModel.GetActivitiesAssignableToAnActivityGroup

        ' With no assignable activities this ReDims to -1, which VB treats as an empty array, and
        ' the loop body does not run.
        ReDim WellListOneAvbl(swlist.Count - 1)
        For WlCount = 0 To swlist.Count - 1
            WellListOneAvbl(WlCount) = swlist(WlCount).Name
        Next


        'Puts the activities of the group in the different columns of the DataGridView:
        ActivitiesDataGridView.RowCount = MyActivityGroup.Activities.Count
        ' WlCount is reused here as the row index while the group's activities are walked.
        WlCount = 0
        For Each activity As Activity In MyActivityGroup.Activities
            Dim ap As ActivityProperties = CType(activity(ActiveScenario), ActivityProperties)
            With ActivitiesDataGridView.Rows(WlCount)
                ' The row keeps the scenario properties of its activity, and the edit handlers
                ' read them back from the Tag.
                .Tag = ap

                Dim ActivityCell As DataGridViewComboBoxCell = CType(.Cells(ActivityColumn.Index), DataGridViewComboBoxCell)
                ' The value is cleared before the items are replaced so the cell never holds a
                ' value missing from its list, which a DataGridViewComboBoxCell reports as a
                ' DataError.
                ActivityCell.Value = Nothing
                ActivityCell.Sorted = True
                ActivityCell.Items.Clear()
                ActivityCell.Items.AddRange(WellListOneAvbl)
                ' The row's own activity is added to the assignable names so its name is always
                ' among the items and can be shown as the cell value.
                ActivityCell.Items.Add(activity.Name)
                ActivityCell.Value = activity.Name

                ' This is an exact type check. Only rows whose activity is a Curb get editable
                ' start linkage, lag and date; for any other type, including subclasses of Curb,
                ' the start cells are emptied and locked.
                If activity.GetType() Is GetType(Curb) Then
                    With .Cells(StartLinkColumn.Index)
                        .Value = ap.StartLinkage.ToString
                        .ReadOnly = False
                    End With
                    With .Cells(StartLagColumn.Index)
                        .Value = ap.StartLag
                        .ReadOnly = False
                    End With
                    .Cells(StartDateColumn.Index).Value = ToFUTUREStoredDateAndTimeFormat(ap.ImplementationDate)
                Else
                    With .Cells(StartLinkColumn.Index)
                        .Value = Nothing
                        .ReadOnly = True
                    End With
                    With .Cells(StartLagColumn.Index)
                        .Value = Nothing
                        .ReadOnly = True
                    End With
                    .Cells(StartDateColumn.Index).Value = Nothing
                End If


                ' Every row shows completion linkage, lag and date, whatever the activity type.
                .Cells(CompletionLinkColumn.Index).Value = ap.CompletionLinkage.ToString
                .Cells(CompletionLagColumn.Index).Value = ap.CompletionLag
                .Cells(CompletionDateColumn.Index).Value = ToFUTUREStoredDateAndTimeFormat(ap.TerminationDate)

            End With
            WlCount += 1
        Next


        ' Runs after the read so the enabled state follows the approval status just loaded.
        UpdateFormEnabledControls()

    End Sub

    ''' <summary>
    ''' Only the Working approval state enables the tab pages. Any other state disables them all and
    ''' paints the name box with the entity's approval colour.
    ''' </summary>
    Private Sub UpdateFormEnabledControls()

        If MyModelEntity.ApprovalStatus = EntityInModel.ApprovalStates.Working Then

            NameOfChangeBox.BackColor = commonPropertiesColor

            For Each ap As TabPage In TabControl1.TabPages
                ap.Enabled = True
            Next

        Else

            NameOfChangeBox.BackColor = MyModelEntity.ApprovalColor

            For Each ap As TabPage In TabControl1.TabPages
                ap.Enabled = False
            Next

        End If

    End Sub

    ''' <summary>
    ''' A single handler serves both pickers; sender decides whether the implementation or the
    ''' termination date is written.
    ''' </summary>
    Private Sub DateTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles StartDatePicker.Validating, EndDatePicker.Validating
        Try
            With MyActivityGroupProperties
                If sender Is StartDatePicker Then
                    .ImplementationDate = StartDatePicker.Value
                ElseIf sender Is EndDatePicker Then
                    .TerminationDate = EndDatePicker.Value
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception

            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' An empty selection clears the project; any other name is looked up in the parent model.
    ''' </summary>
    Private Sub ProjectsComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ProjectsComboBox.Validating
        Try
            With MyActivityGroup
                If ProjectsComboBox.SelectedItem.ToString = "" Then
                    .Project = Nothing
                Else
                    .Project = .ParentModel.ProjectFoundFromName(ProjectsComboBox.SelectedItem.ToString, True)
                End If

            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub ProjectGroupOverridingComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ProjectGroupOverridingComboBox.Validating

        Try
            ' The return inside Try skips the write while the form is being built or filled from
            ' the entity.
            If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            With MyActivityGroup
                ' The combo text is passed straight to the lookup, and no empty-string case is
                ' handled here.
                .ProjectGroupOverriding = .ParentModel.ProjectGroupFoundFromName(ProjectGroupOverridingComboBox.Text, False)
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub CostTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CostTextBox.Validating
        Try
            ' Non-numeric text leaves Cost unchanged, but completion events are still raised.
            ' Entering 3 stores 3,000,000.
            If IsNumeric(CostTextBox.Text) Then
                MyActivityGroupProperties.Cost = CDbl(CostTextBox.Text) * 1.0E+06
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub currencyComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles currencyComboBox.SelectedIndexChanged
        Try
            If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            MyActivityGroup.CurrencyUnit = currencyComboBox.Text

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub CashFlowComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CashFlowComboBox.SelectedIndexChanged
        Try
            If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            MyActivityGroup.CashFlowName = CashFlowComboBox.Text

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Maps an edited grid cell to the matching property of the row's ActivityProperties.
    ''' Header-row events and events fired while the form is loading are ignored.
    ''' </summary>
    Private Sub ActivitiesDataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ActivitiesDataGridView.CellValueChanged

        Try
            If e.RowIndex < 0 Then Exit Sub

            If m_ReadingFormDataFromEntity Or m_initialising Then Exit Sub

            Dim ActivityPr As ActivityProperties = CType(ActivitiesDataGridView.Rows(e.RowIndex).Tag, ActivityProperties)

            Dim ValueinCell As Object = ActivitiesDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            Select Case e.ColumnIndex
                'Activity Well or Modification's name:
                Case ActivityColumn.Index
                    ' A changed name swaps the group member. The old activity leaves the group,
                    ' the chosen one joins it, and the old row's group settings such as linkage
                    ' and lag are copied to the new activity's properties.
                    If ActivityPr.Name <> ValueinCell.ToString Then
                        Dim AssociatedActivity As Activity = ParentModel.ActivityFoundFromName(ValueinCell.ToString, True)
                        Dim AssociatedActivityProperties As ActivityProperties = CType(AssociatedActivity(ActiveScenario), ActivityProperties)
                        'null out old ActivityGroup association (Note that settings of the ActivityPr being pointed to are copied over)
                        ActivityPr.Activity.ActivityGroup = Nothing
                        AssociatedActivity.ActivityGroup = MyActivityGroup
                        ActivityPr.CopyActivityGroupRelatedSettingsTo(AssociatedActivityProperties)
                    End If
                    'Start date linkage property:
                Case StartLinkColumn.Index
                    ' The cell string, "ToGroupStart" or "ToGroupEnd", is parsed back into the
                    ' enum; any other text throws and goes to the catch.
                    ActivityPr.StartLinkage = CType([Enum].Parse(GetType(ActivityProperties.LinkageToGroup), ValueinCell.ToString), ActivityProperties.LinkageToGroup)
                    'Start lag property:
                Case StartLagColumn.Index
                    ' A non-numeric lag is ignored, so the property keeps its earlier value.
                    If IsNumeric(ValueinCell) Then ActivityPr.StartLag = CDbl(ValueinCell)
                    'Completion linkage:
                Case CompletionLinkColumn.Index
                    ActivityPr.CompletionLinkage = CType([Enum].Parse(GetType(ActivityProperties.LinkageToGroup), ValueinCell.ToString), ActivityProperties.LinkageToGroup)
                    'Completion lag:
                Case CompletionLagColumn.Index
                    If IsNumeric(ValueinCell) Then ActivityPr.CompletionLag = CDbl(ValueinCell)
            End Select

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the first assignable activity to this group; the user can then pick a different one in
    ''' that row's activity column.
    ''' </summary>
    Private Sub addItemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addItemButton.Click
        Try
            Dim swlist = ParentModel.GetActivitiesAssignableToAnActivityGroup()

            ' With nothing left to assign, the user is told so and no entity change or completion
            ' event happens.
            If swlist.Count = 0 Then
                EvvezoTaskDialog.EvvezoMsgBox("All Wells, Curbs or PlannedChanges are already either assigned to Activity Groups or in production. ", MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
                Exit Sub
            End If

            swlist.First().ActivityGroup = MyActivityGroup
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the activity from the row that holds the current cell and removes it from the group.
    ''' If there is no current cell, the exception goes to the catch and is reported.
    ''' </summary>
    Private Sub deleteItemButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles deleteItemButton.Click
        Try
            Dim ap As ActivityProperties = CType(ActivitiesDataGridView.CurrentCell.OwningRow.Tag, ActivityProperties)
            ap.Activity.ActivityGroup = Nothing
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub


End Class
