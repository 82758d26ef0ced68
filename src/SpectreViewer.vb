' Shows one run held in m_SpectreToView: its distinct entity names from the run's profile table,
' its metadata from the Runs table, and a read-only grid of the selected entity's profile.
' UpdateSpectreToView fills the list and the labels, then selects the first entity, which raises
' SelectedIndexChanged and so fills the grid through PopulateDataGridView. The plot button hands
' entity names to a chart form. Merge-and-save writes a copy of the run with short timesteps
' merged, may wait for the database writes, and then calls UpdateSpectreToView again so the form
' shows the new run.
Imports EvvezoTaskDialog
Imports SpreadsheetGear


Public Class SpectreViewer
#Region "Class Variables"
    ''' <summary>
    ''' The run being viewed; every property and query reads from it, and a successful merge
    ''' replaces it.
    ''' </summary>
    Private m_SpectreToView As DatabaseRun
    Private m_DataGridRecordSet As FutureRecordSet
    Private m_DataChanged As Boolean
    Private m_AllowOverwrite As Boolean = False


#End Region
#Region "Class Properties"

    Public ReadOnly Property SpectreToView As DatabaseRun
        Get
            Return m_SpectreToView
        End Get
    End Property

    Public ReadOnly Property SpectreID As String
        Get
            Return m_SpectreToView.ID
        End Get
    End Property

    Public ReadOnly Property SpectreDataBase As FUTUREDatabase
        Get

            Return m_SpectreToView.Database
        End Get
    End Property


#End Region
#Region "Class Constructors"

    Public Sub New(ByVal spectreToView As DatabaseRun)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFont(Me)
        ' Runs after InitializeComponent because it fills controls that the designer creates.
        UpdateSpectreToView(spectreToView)
    End Sub

#End Region
#Region "Subs"


    Private Sub UpdateSpectreToView(ByVal spectreToView As DatabaseRun)

        m_SpectreToView = spectreToView
        ' The caption is set before the database check, so the title shows even when there is no
        ' database.
        Me.Text = spectreToView.LongName

        ' With no database, the list and labels keep their designer values and no queries run.
        If SpectreDataBase IsNot Nothing Then

            Dim sSQL As String
            Dim rs As FutureRecordSet

            'set the listbox of entities
            sSQL = "SELECT DISTINCT Name FROM " & _
                                    spectreToView.NameOfTableContainingProfiles & _
                                    " WHERE Run = '" & Replace(SpectreID, "'", "''") & "' ORDER BY NAME"
            ' Single quotes in the ID are doubled so they cannot end the SQL literal; the table
            ' name is joined in unchanged.
            rs = SpectreDataBase.OpenReadOnlyRecordSet(sSQL)

            EntitiesListBox.Items.Clear()

            ' On an empty result a placeholder item is added but not selected, so the grid is not
            ' filled from it.
            If rs.EOF Then
                EntitiesListBox.Items.Add("No items found.")
            Else
                While Not rs.EOF
                    EntitiesListBox.Items.Add(
                                   RemoveDBNullsFromString(rs.Fields("Name").Value, ""))
                    rs.MoveNext()
                End While
                ' Selecting index 0 raises SelectedIndexChanged, which loads the first entity into
                ' the grid.
                EntitiesListBox.SetSelected(0, True)
            End If

            ' The first record set is closed before rs is reused for the metadata query.
            rs.Close()
            rs = Nothing

            'now set metadata
            sSQL = "SELECT Author, DateOfComputation, Source, Description, RunUnits, NameOfUserLockingRun" & _
                 " FROM Runs WHERE Run ='" & Replace(SpectreID, "'", "''") & "'"

            rs = SpectreDataBase.OpenReadOnlyRecordSet(sSQL)


            AuthorLabel.Text = GetLabelText(RemoveDBNullsFromString(rs.Fields("Author").Value, ""))

            UnitsLabel.Text = GetLabelText(RemoveDBNullsFromString(rs.Fields("RunUnits").Value, ""))

            ' Source and description are joined by a space; when both are empty the result is a
            ' single space, which GetLabelText returns as it is rather than "N/A".
            SourceRichTextBox.Text = GetLabelText(RemoveDBNullsFromString(rs.Fields("Source").Value, "") & " " &
                               RemoveDBNullsFromString(rs.Fields("Description").Value, ""))

            DateAddedLabel.Text = GetLabelText(RemoveDBNullsFromString(rs.Fields("DateOfComputation").Value, ""))

            ' An empty locking user name is shown as "Unlocked"; otherwise the label shows that
            ' user's name.
            If RemoveDBNullsFromString(rs.Fields("NameOfUserLockingRun").Value, "") = "" Then
                LockLabel.Text = "Unlocked"
            Else
                LockLabel.Text = RemoveDBNullsFromString(rs.Fields("NameOfUserLockingRun").Value, "")
            End If

            rs.Close()
            rs = Nothing


        End If

    End Sub

    ''' <summary>
    ''' Uses the selected entity, falls back to the first list item, and does nothing when the list
    ''' is empty. It binds a DataView over the profile's table and then formats the date columns.
    ''' </summary>
    Private Sub PopulateDataGridView()

        Dim selectedValue As String

        If EntitiesListBox.SelectedItem IsNot Nothing Then
            selectedValue = EntitiesListBox.SelectedItem
        ElseIf EntitiesListBox.Items.Count > 0 Then
            selectedValue = EntitiesListBox.Items(0)
        Else
            Exit Sub
        End If


        Dim aProfile As DatabaseProductionProfile = SpectreToView.GetDatabaseProfile(selectedValue)
        Dim dView As New DataView(aProfile.CreateDataTableForProfiles())

        SpectreDataGridView.DataSource = dView

        ' Date formatting runs after binding, so the loop covers whatever columns the grid holds
        ' once the data source is set.
        SpectreDataGridView.ReadOnly = True
        For Each dvgColumn As DataGridViewColumn In SpectreDataGridView.Columns
            If dvgColumn.ValueType Is GetType(Date) Then
                dvgColumn.DefaultCellStyle.Format = FutureApp.StoredDateAndTimeFormat
            End If
        Next

    End Sub

#End Region

    Private Sub EntitiesListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntitiesListBox.SelectedIndexChanged


        Try
            ' Nothing is loaded when no entity is selected.
            If EntitiesListBox.SelectedItem Is Nothing Then Exit Sub


            SetMicePointers(Cursors.WaitCursor)
            PopulateDataGridView()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)

        Finally
            ' Finally restores the cursor after an error or an early exit as well.
            SetMicePointers(Cursors.Default)
        End Try

    End Sub


    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.Close()

    End Sub

    Private Sub PlotProfileButton_Click(sender As Object, e As EventArgs) Handles PlotProfileButton.Click


        Try


            Dim aSpectreProfilePlot As New frmFutureProfileChart

            ' With fewer than 10 entries every entity is plotted; for example, 3 entries add three
            ' profiles, while 12 add only the selected one. The "No items found." placeholder
            ' counts as an entry.
            If EntitiesListBox.Items.Count < 10 Then
                For Each entity In EntitiesListBox.Items
                    Dim xentity As String = entity.ToString
                    aSpectreProfilePlot.AddProfilesForOneEntity(SpectreToView, xentity)
                Next
            Else
                Dim xentity As String = EntitiesListBox.SelectedItem.ToString
                aSpectreProfilePlot.AddProfilesForOneEntity(SpectreToView, xentity)
            End If

            aSpectreProfilePlot.ShowOnMainForm(fMainForm.ChartsDockPage)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub
#Region "Functions"
    ''' <summary>
    ''' Turns an empty database string into "N/A" for display; any other text is returned unchanged.
    ''' </summary>
    Private Function GetLabelText(ByVal DBString As String) As String

        If DBString = "" Then
            Return "N/A"
        Else
            Return DBString
        End If

    End Function

#End Region

    ''' <summary>
    ''' Replaces the grid's default data-error handling with a fixed message box.
    ''' </summary>
    Private Sub SpectreDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles SpectreDataGridView.DataError

        EvvezoTaskDialog.EvvezoMessageBox.Show(
            "Invalid Data Entry.", "Spectre Edit", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            ' Failures are reported through ErrorsFromGUI rather than propagated to the caller.
            SpectreDataGridView.CopySelectedCellsToClipboard()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        Try
            SpectreDataGridView.PasteFromClipBoard()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    Private Sub MergeAndSaveAsButton_Click(sender As Object, e As EventArgs) Handles MergeAndSaveAsButton.Click

        Dim sInputDuration As String
        Dim dInputDuration As Double
        Dim badinput As Boolean
        Dim aSqlInsertion As SqlInsertion

        Try
            sInputDuration = InputBox("Minimum Timestep Length (Days)",
                                      "Specify Minimum Timestep Length - Shorter timesteps will be merged", "10.0")
            ' Cancelling the InputBox returns an empty string, so the merge stops without a
            ' message.
            If Len(sInputDuration) = 0 Then
                Exit Sub
            End If


            ' Non-numeric text, such as "abc", and values at or below zero, such as "0" or "-5",
            ' are rejected; "2.5" becomes 2.5 days.
            If Not IsNumeric(sInputDuration) Then
                badinput = True
            Else
                dInputDuration = CDbl(sInputDuration)
                If dInputDuration <= 0.0 Then
                    badinput = True
                End If
            End If


            If badinput Then
                EvvezoMsgBox("You need to specify a number greater than zero for the minimum timestep length",
                                MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Exit Sub
            End If


            'create a new spectre 
            Dim aNewSpectreItem As New frmSaveAsExplorer(SpectreDataBase.Address, FUTUREDatabase.RecentFolderTypes.SaveSpectre)

            ' Set name and lock the type of file to Spectres
            With aNewSpectreItem
                ' The type is fixed, and the default name is the current run's name with
                ' "_MergedTimeSteps" appended.
                .TypeComboBox.Enabled = False
                .NameTextBox.Text = SpectreToView.Name & "_MergedTimeSteps"
            End With

            Dim newSpectreName As String
            If aNewSpectreItem.ShowDialog(fMainForm) = DialogResult.OK Then
                ' The new name is the dialog's folder path, a backslash, and the item name the
                ' user chose.
                newSpectreName = aNewSpectreItem.FullPathLabel.Text & "\" & aNewSpectreItem.NewItemName
            Else
                Exit Sub
            End If

            aNewSpectreItem = Nothing

            SetMicePointers(Cursors.WaitCursor)

            ' Builds the new run from the current run's profiles, merging timesteps shorter than
            ' dInputDuration days.
            Dim newSpectre As DatabaseRun = _
                SpectreToView.SaveProfilesAsNewSpectreWithTimeStepsMergedAsRequired(newSpectreName, dInputDuration)


            'now ask if the user wants to wait until database writing is complete or close this window
            'and continue to get results displayed in the main GIS grid
            'the default choice is that user wants to wait

            SpectreDataBase.RaiseGuiNeedsUpdatingEvent(Me)

            ' After the GUI update event is raised, the user is asked only when the background
            ' queue estimate exceeds 10 seconds; otherwise the code waits without asking.
            If SpectreDataBase.TimeRemainingOnBackgroundQueue.TotalSeconds > 10 Then

                'Wait / Don't Wait Question
                Dim userquestion As String =
                                        "Do you want to wait until the writing to database of the new profiles is completed? " &
                                        "If you click 'No', the Profiles Viewer Window will close."

                'the MsgBox settings
                Dim msgvalue As MsgBoxResult = MsgBoxResult.Yes


                msgvalue = EvvezoMsgBox(userquestion, MsgBoxStyle.Question +
                        MsgBoxStyle.YesNo, "Wait until writing to database completed?")

                If msgvalue = MsgBoxResult.Yes Then
                    ' Blocks until the new run's profile writes have executed, so the reload below
                    ' reads complete data.
                    newSpectre.PauseUntilProfilesWriteExecuted()

                Else
                    ' Choosing No closes the form without reloading, so the viewer never shows the
                    ' new run.
                    Me.Close()
                    Exit Sub
                End If


            Else
                newSpectre.PauseUntilProfilesWriteExecuted()

            End If

            ' Reloads the list, labels, and grid from the merged run, and it becomes the run the
            ' form views.
            UpdateSpectreToView(newSpectre)

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        Finally
            If Not aSqlInsertion Is Nothing Then
                aSqlInsertion = Nothing
            End If

            SetMicePointers(Cursors.Default)
        End Try

    End Sub

    Private Sub SpectreViewer_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Single selection means SelectedItem always refers to one entity.
        EntitiesListBox.SelectionMode = SelectionMode.One
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        Try
            ' Errors from deleting rows are reported through ErrorsFromGUI like the other menu
            ' actions.
            SpectreDataGridView.DeleteAllSelectedRows()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub
End Class
