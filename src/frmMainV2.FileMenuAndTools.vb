' Handlers for the main form's file, backstage, help and tools commands. Most open a modal dialog
' inside a Using block and send any exception to Utilities.ErrorsFromGUI, so no exception escapes
' an event handler; backstage handlers also close the backstage in a Finally block. The Open and
' Save As drop-downs are rebuilt each time they open, through UpdateToolStripWithCurrentDatabase
' and the two move helpers. Each menu item's Tag holds a database address, which the click
' handlers pass on. The aggregate-profiles handler writes summed well historicals into a new or
' existing spectre, and the assistant window is shown modelessly through a property that recreates
' it when needed.
Option Explicit On
Option Strict On
Option Infer Off
Imports System.IO
Imports System.ComponentModel
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.Layout
Imports MindFusion.Drawing
Imports FUTURE.FutureEvents
Imports FUTURE.Utilities
Imports FUTURE.Utilities.Miscellaneous
Imports FUTURE.Utilities.GeneralTypes.Miscellaneous
Imports SpreadsheetGear
Imports EvvezoTaskDialog

Partial Public Class frmMainV2

    Inherits Syncfusion.Windows.Forms.Tools.RibbonForm

    'AI related members...
    ''' <summary>
    ''' Recreates the assistant window whenever it is missing or disposed. A modeless form that the
    ''' user closes is disposed, so a stale reference must never be reused.
    ''' </summary>
    Private ReadOnly Property AIForm As FormChatbotAI
        Get
            If m_AIForm Is Nothing OrElse m_AIForm.IsDisposed Then
                m_AIForm = New FormChatbotAI()
            End If
            Return m_AIForm
        End Get
    End Property

    ''' <summary>
    ''' The Using block disposes the dialog once ShowDialog returns. The same open, wait and dispose
    ''' pattern is repeated by the simple tool handlers below.
    ''' </summary>
    Private Sub ImportSpreadsheetToolStripButton_Click(sender As Object, e As EventArgs) Handles ImportSpreadsheetToolStripButton.Click
        Try
            Using frm As ImportSpreadsheetForCalculationsForm = New ImportSpreadsheetForCalculationsForm()
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The active model is passed to the dialog exactly as it is; unlike the aggregate handler,
    ''' nothing here checks it first.
    ''' </summary>
    Private Sub DifferenceForecastToolStripButton_Click(sender As Object, e As EventArgs) Handles DifferenceForecastToolStripButton.Click
        Try
            Using frm As DifferenceForecastsForm = New DifferenceForecastsForm(FutureApp.ActiveModel)
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The steps run in order: the target name is chosen, the target spectre is found or created,
    ''' the aggregates are computed, and then properties, size and the completion command are
    ''' written. A cancelled dialog or a name that belongs to a non-spectre item stops the process
    ''' before anything is written.
    ''' </summary>
    Private Sub AggregateProfilesToolStripButton_Click(sender As Object, e As EventArgs) Handles AggregateProfilesToolStripButton.Click
        Try
            ' Aggregates are built from the active model's historical spectre, so both the model
            ' and that spectre must exist before anything else runs.
            If FutureApp.ActiveModel Is Nothing OrElse FutureApp.ActiveModel.HistoricalSpectre Is Nothing Then
                EvvezoMsgBox("No aggregate (reservoir, node, field etc) historical profiles available. You need to open a Model that uses a Historical Spectre containing well historicals.", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Return
            End If

            Dim DB As FUTUREDatabase = FutureApp.ActiveModel.Database

            ' The explorer opens at the model's database, using the LoadHistoricalSpectre
            ' recent-folder type. The name is prefilled from the source spectre, so "Base" becomes
            ' "Base_Aggregate". The type combo is disabled so the user cannot pick a different
            ' item type.
            Dim frmSaveAs As frmSaveAsExplorer = New frmSaveAsExplorer(DB.Address, FUTUREDatabase.RecentFolderTypes.LoadHistoricalSpectre)
            With frmSaveAs
                .NameTextBox.Text = FutureApp.ActiveModel.HistoricalSpectre.Name & "_Aggregate"
                .TypeComboBox.Enabled = False
                Call .ShowDialog(fMainForm)
                ' On cancel the explorer is closed and disposed and the handler returns; no
                ' spectre has been created or changed at that point.
                If .DialogResult <> DialogResult.OK Then
                    frmSaveAs.Close()
                    frmSaveAs.Dispose()
                    frmSaveAs = Nothing
                    Return
                End If
                Dim newNameLong As String = .NewItemLongName
                Call frmSaveAs.Close()
                frmSaveAs.Dispose()
                frmSaveAs = Nothing

                ' An existing item with that long name is reused; Nothing means a new spectre must
                ' be created.
                Dim spectre As DatabaseRun = DB.DatabaseRunFromLongName(newNameLong)
                If spectre IsNot Nothing Then
                    ' Only Spectre or HistoricalSpectre runs may receive the aggregates. Any other
                    ' run type raises an ApplicationException, which the Catch below reports, and
                    ' nothing is written.
                    If spectre.RunType <> DatabaseRun.RunTypes.Spectre And spectre.RunType <> DatabaseRun.RunTypes.HistoricalSpectre Then Throw New ApplicationException("'" & newNameLong & "' exists in the database but is not a Spectre. ")
                Else
                    ' A new run becomes a historical spectre and takes its profile compression
                    ' setting from the source historical spectre.
                    spectre = New DatabaseRun(DB, newNameLong)
                    spectre.SetRunTypetoHistoricalSpectre()
                    spectre.UseCompressedProfiles = FutureApp.ActiveModel.HistoricalSpectre.UseCompressedProfiles
                End If

                ' The wait cursor is set here, and the default cursor is restored only at the end
                ' of the success path.
                Dim OldCursor As System.Windows.Forms.Cursor = Cursors.WaitCursor
                SetMicePointers(OldCursor)

                ' The returned count of aggregates is written later as the spectre's size.
                Dim numAggs As Integer = FutureApp.ActiveModel.SaveHistoricalAggragatesToSpectre(spectre)

                Dim newDescription As String
                Dim newSource As String
                ' An empty description marks a fresh target, which gets new description and source
                ' texts. An existing spectre keeps its source and has a sentence appended to its
                ' description, so repeated runs add that sentence again each time.
                If spectre.Description = "" Then
                    newDescription = "Historical aggregates for reservoirs, nodes etc, calculated from the sum of the well historicals from " & FutureApp.ActiveModel.HistoricalSpectre.LongName & " using the Model " & FutureApp.ActiveModel.LongName & ". "
                    newSource = "Historical aggregates saved within FUTURE"
                Else
                    newDescription = spectre.Description & " Also contains historical aggregates for reservoirs, nodes etc, calculated from the sum of the well historicals. "
                    newSource = spectre.Source
                End If
                ' The date range is copied from the source historical spectre, whether the target
                ' is new or reused.
                spectre.SetStartDate(FutureApp.ActiveModel.HistoricalSpectre.StartDate)
                spectre.SetEndDate(FutureApp.ActiveModel.HistoricalSpectre.EndDate)
                ' Properties are written first, then the size, and the write-complete command is
                ' submitted last, after all other data for the spectre.
                spectre.WriteSpectrePropertiesToDB(newDescription, newSource)
                spectre.UpdateSizeOfSpectreOrForecastToDB(numAggs)
                spectre.SubmitProfilesWriteCompleteCommand()

                ' The database event tells listening views to refresh, so the new or updated
                ' spectre appears in them.
                DB.RaiseGuiNeedsUpdatingEvent(Me)

                OldCursor = Cursors.Default
                SetMicePointers(OldCursor)
            End With

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ChangeSpectreGUIDToolStripButton_Click(sender As Object, e As EventArgs) Handles ChangeSpectreGUIDToolStripButton.Click
        Try
            Using frm As ChangeDbItemGUID = New ChangeDbItemGUID
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub SearchForModelToolStripButton_Click(sender As Object, e As EventArgs) Handles SearchForModelToolStripButton.Click
        Try
            Using frm As SearchRunForm = New SearchRunForm
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub StochasticToolStripButton_Click(sender As Object, e As EventArgs) Handles StochasticToolStripButton.Click
        Try
            Using frm As EditStochasticDataForm = New EditStochasticDataForm(FutureApp.ActiveModel)
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub UncompressProfileToolStripButton_Click(sender As Object, e As EventArgs) Handles UncompressProfileToolStripButton.Click
        Try
            Using frm As UncompressProfilesForm = New UncompressProfilesForm
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Network layouts are copied from another saved Model into the active model. Afterwards each
    ''' network raises a MapContents change and the diagram maps are refreshed.
    ''' </summary>
    Private Sub ReadNetworkLayoutToolStripButton_Click(sender As Object, e As EventArgs) Handles ReadNetworkLayoutToolStripButton.Click
        Try
            Dim currentModel As Model = GetActiveModel(False)
            If currentModel Is Nothing Then Return

            ' A model that has no database, or whose database address equals that of the database
            ' for new runs, counts as unsaved and is refused.
            If currentModel.Database Is Nothing OrElse currentModel.Database.Address = FutureApp.DBForNewRuns.Address Then
                EvvezoMessageBox.Show("You need to save the Model before reading layouts. ", "Reading map layouts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            Dim runExplorer As OpenRunExplorer = New OpenRunExplorer(currentModel.Database.Address, FUTUREDatabase.RecentFolderTypes.OpenRun, EvvezoBrowser.TypesToOpen.Models, False)
            runExplorer.ShowDialog(Me)
            ' On cancel the cursor is reset and the explorer is disposed before returning.
            If runExplorer.DialogResult = DialogResult.Cancel Then
                Dim CursorDefault As System.Windows.Forms.Cursor = Cursors.Default
                SetMicePointers(CursorDefault)
                runExplorer.Dispose()
                Return
            End If
            ' The selected browser item is resolved to the current database item with the same
            ' long name before its type is checked.
            Dim dbItem As DatabaseItem = runExplorer.OpenRunEvvezoBrowser.SelectedDatabaseItem.GetCurrentDbItemWithMyLongName
            ' IsAssignableFrom accepts DatabaseRun and any type derived from it. Other item types
            ' are skipped without a message, but the network notifications below still run.
            If GetType(DatabaseRun).IsAssignableFrom(dbItem.GetType) Then
                Dim run As DatabaseRun = CType(dbItem, DatabaseRun)
                If run.RunType = DatabaseRun.RunTypes.Model Then
                    currentModel.ReadNetworkLayoutsFromDbModel(run)
                Else
                    EvvezoMsgBox("Unable to read Network layouts from '" & run.LongName & "', since it is not a Model.", MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
                End If
            End If
            runExplorer.Dispose()
            runExplorer = Nothing

            ' Each network is notified whether or not layouts were read, so bound views reload
            ' their map contents.
            For Each net As Network In currentModel.Networks
                Call net.NotifyPropertyChanged("MapContents")
            Next

            ' The diagram update runs only when the model has a GUI control.
            Dim modelGui As ModelMainGUIControl = GetModelGUI(currentModel)
            If modelGui IsNot Nothing Then UpdateDiagramMapsLoadedFromOldDBFormat(modelGui)

            Dim CursorDefault2 As System.Windows.Forms.Cursor = Cursors.Default
            SetMicePointers(CursorDefault2)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub AnonymizeModelToolStripButton_Click(sender As Object, e As EventArgs) Handles AnonymizeModelToolStripButton.Click
        Try
            Dim currentModel As Model = GetActiveModel(False)
            ' And binds tighter than OrElse, so the test reads as: no model, or both spectres are
            ' Nothing. A model that has only a well-test spectre therefore passes.
            If currentModel Is Nothing OrElse currentModel.HistoricalSpectre Is Nothing And currentModel.WellTestSpectre Is Nothing Then
                EvvezoMsgBox("Anonymization can only be applied to a saved Model that uses a historical spectre.", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Return
            End If

            ' Any answer other than Yes cancels before the model is changed.
            Dim ret As MsgBoxResult = EvvezoMsgBox("Anonymization applies random multipliers to historical data, renames all Wells, Reservoirs, Nodes etc and then saves the Model under a new name. " & vbLf & vbLf & "Do you want to proceed? ", MsgBoxStyle.YesNo, "Evvezo FUTURES")
            If ret <> MsgBoxResult.Yes Then Return

            Dim CursorWait As System.Windows.Forms.Cursor = Cursors.WaitCursor
            SetMicePointers(CursorWait)

            ' Anonymize changes the model in place. RaiseModelChanged then tells listeners, and
            ' the cursor is restored before the save.
            currentModel.Anonymize()

            RaiseModelChanged(New FutureEventArgs(currentModel))

            Dim CursorDefault As System.Windows.Forms.Cursor = Cursors.Default
            SetMicePointers(CursorDefault)

            ' The save uses the same arguments as the quick-save handler.
            SaveActiveModel(False, False, "")

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub ImportPropertiesFromExcelToolStripButton_Click(sender As Object, e As System.EventArgs) Handles ImportPropertiesFromExcelToolStripButton.Click
        ' The GUI control is fetched outside Try so the Finally block can see it and resume
        ' refreshing even when the dialog throws.
        Dim modelUIControl As ModelMainGUIControl = fMainForm.GetActiveModelGUI(True)
        Try
            If modelUIControl Is Nothing Then
                EvvezoMessageBox.Show("There is no active Model.", "Load Properties")
                Exit Sub
            End If

            Using frm As FUTURE.LoadEntityPropsFromExcel = New LoadEntityPropsFromExcel
                ' GUI refresh stays suspended while the import dialog is open, and the Finally
                ' block switches it back on.
                modelUIControl.IsGUIRefreshSuspended = True
                frm.ShowDialog(fMainForm)
            End Using

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            If modelUIControl IsNot Nothing Then modelUIControl.IsGUIRefreshSuspended = False
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves both menu items. The sender decides which radio button is pre-checked:
    ''' gas for the gas item, oil for any other sender.
    ''' </summary>
    Private Sub ReservesSummaryForSelectionToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles OilReservesSelectionToolStripMenuItem.Click, GasReservesSelectionToolStripMenuItem.Click
        Try
            Using frm As ReservesReportSelectionForm = New ReservesReportSelectionForm
                If sender Is GasReservesSelectionToolStripMenuItem Then
                    frm.GasRadioButton.Checked = True
                Else
                    frm.OilRadioButton.Checked = True
                End If
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub AddEditSpreadsheetExportsToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles SpreadsheetExportsToolStripButton.Click
        Try
            Using frm As EditSpreadsheetExportForm = New EditSpreadsheetExportForm(FutureApp.ActiveModel)
                ' Unlike the other dialogs here, this one is shown without an owner window.
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Backstage handlers close the backstage in Finally, so it closes on success and on error
    ''' alike.
    ''' </summary>
    Private Sub OptionsButton_Click(sender As System.Object, e As System.EventArgs) Handles BackstageOptionsButton.Click
        Try
            ShowOptions()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    ''' <summary>
    ''' Four buttons share this handler. Each creates a new model with an empty name and no source
    ''' object.
    ''' </summary>
    Private Sub NewModelToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles NewModelButton.Click, NewModelToolStripButton.Click, BackstageHomeNewModelButton.Click, BackstageNewModelButton.Click
        Try
            CreateNewModel("", Nothing, "")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    ''' <summary>
    ''' The extension passed decides which kind of database file is created; the FTRL handler below
    ''' differs only in that argument.
    ''' </summary>
    Private Sub NewFTRSToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles NewFTRSButton.Click, NewFTRSToolStripButton.Click, BackstageHomeNewFTRSButton.Click, BackstageNewFTRSButton.Click
        Try
            CreateNewFutureDatabase(".ftrs")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    Private Sub NewFTRLToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles NewFTRLToolStripButton.Click, BackstageNewFTRLButton.Click
        Try
            CreateNewFutureDatabase(".ftrl")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    Private Sub HomeBrowseForModelButton_Click(sender As System.Object, e As System.EventArgs) Handles OpenModelButton.Click, OpenModelBrowseToolStripMenuItem.Click, BackstageHomeBrowseForModelButton.Click, BackstageBrowseForModelButton.Click
        Try
            ' An empty argument is passed here, whereas the current-database menu item passes its
            ' stored address.
            FileOpen_Renamed("")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    Private Sub OpenDatabaseBrowseToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenDatabaseButton.Click, OpenDatabaseBrowseToolStripMenuItem.Click, BackstageBrowseForDatabaseButton.Click
        Try
            OpenDatabase()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    Private Sub SaveToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles QuickSaveToolStripButton.Click, BackstageSaveButton.Click
        Try
            ' The Save As handlers further down call the same method with different flag and
            ' address arguments.
            SaveActiveModel(False, False, "")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub

    ''' <summary>
    ''' The current-database entry is refreshed first. Moving the separator to the top and then the
    ''' item puts the item first and the separator second. Moving the browse separator and then the
    ''' browse item to the bottom leaves browse as the last entry, so the list reads: current
    ''' database, separator, other items, separator, browse.
    ''' </summary>
    Private Sub OpenModelToolStripDropDownButton_DropDownOpening(sender As Object, e As EventArgs) Handles OpenModelToolStripDropDownButton.DropDownOpening
        Try
            UpdateToolStripWithCurrentDatabase(OpenFromCurrentDatabaseToolStripMenuItem, "From current database: ")
            Call MoveToolStripItemToTop(OpenFromCurrentDatabaseSeparator)
            Call MoveToolStripItemToTop(OpenFromCurrentDatabaseToolStripMenuItem)

            Call MoveToolStripItemToBottom(OpenModelBrowseSeparator)
            Call MoveToolStripItemToBottom(OpenModelBrowseToolStripMenuItem)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub OpenDatabaseToolStripDropDownButton_DropDownOpening(sender As Object, e As EventArgs) Handles OpenDatabaseToolStripDropDownButton.DropDownOpening
        Try
            UpdateToolStripWithCurrentDatabase(OpenCurrentDatabaseToolStripMenuItem, "Current database: ")
            Call MoveToolStripItemToTop(OpenCurrentDatabaseSeparator)
            Call MoveToolStripItemToTop(OpenCurrentDatabaseToolStripMenuItem)

            Call MoveToolStripItemToBottom(OpenDatabaseBrowseSeparator)
            Call MoveToolStripItemToBottom(OpenDatabaseBrowseToolStripMenuItem)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The item must already have an Owner. Removing it before inserting at index 0 keeps it from
    ''' appearing twice.
    ''' </summary>
    Private Sub MoveToolStripItemToTop(itemToMove As ToolStripItem)

        Dim items As ToolStripItemCollection = itemToMove.Owner.Items
        items.Remove(itemToMove)
        items.Insert(0, itemToMove)

    End Sub
    ''' <summary>
    ''' Removing then adding puts the item at the end of its owner's collection.
    ''' </summary>
    Private Sub MoveToolStripItemToBottom(itemToMove As ToolStripItem)

        Dim items As ToolStripItemCollection = itemToMove.Owner.Items
        items.Remove(itemToMove)
        items.Add(itemToMove)

    End Sub
    Private Sub SaveAsToolStripDropDownButton_DropDownOpening(sender As Object, e As EventArgs) Handles SaveAsToolStripDropDownButton.DropDownOpening
        Try
            'Remove the (changable) event handlers...
            For Each itm As ToolStripItem In SaveAsToolStripDropDownButton.DropDownItems
                ' The current-database item is skipped because its handler is bound by a Handles
                ' clause, and RemoveHandler would detach it. The clones from the previous opening
                ' are discarded, so their handlers are removed here.
                If itm IsNot SaveAsToCurrentDatabaseToolStripMenuItem Then
                    RemoveHandler itm.Click, AddressOf SaveAsToNamedDatabaseToolStripMenuItem_Click
                End If
            Next

            ' After Clear, the list is rebuilt in a fixed order: current-database item, separator,
            ' a clone of each MRU entry, browse separator, and browse item.
            SaveAsToolStripDropDownButton.DropDownItems.Clear()
            Dim menuItemsToAdd As List(Of ToolStripItem) = New List(Of ToolStripItem)

            Call UpdateToolStripWithCurrentDatabase(SaveAsToCurrentDatabaseToolStripMenuItem, "In current database: ")
            menuItemsToAdd.Add(SaveAsToCurrentDatabaseToolStripMenuItem)
            menuItemsToAdd.Add(SaveAsCurrentDBSeparator)

            ' New items are built instead of reusing the MRU items, because adding a ToolStripItem
            ' to another collection removes it from its former owner and would empty the MRU menu.
            ' The Tag holds the database address that the click handler uses.
            For Each itm As ToolStripItem In m_MRUDatabases.MenuItems
                Dim CloneMenuItem As ToolStripMenuItem = New ToolStripMenuItem()
                With itm
                    CloneMenuItem.Text = .Text
                    CloneMenuItem.Tag = .Tag
                    CloneMenuItem.ToolTipText = .ToolTipText
                    CloneMenuItem.Enabled = .Enabled
                End With

                AddHandler CloneMenuItem.Click, AddressOf SaveAsToNamedDatabaseToolStripMenuItem_Click
                menuItemsToAdd.Add(CloneMenuItem)
            Next

            menuItemsToAdd.Add(SaveAsBrowseSeparator)
            menuItemsToAdd.Add(SaveAsBrowseToolStripMenuItem)

            ' All items are added in one AddRange call, after the list is complete.
            SaveAsToolStripDropDownButton.DropDownItems.AddRange(menuItemsToAdd.ToArray)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' When the active model has a database other than the database for new runs, the item is
    ''' enabled and shows that database. For example, "C:\Data\Field.ftrs" with prefix "In current
    ''' database: " gives "In current database: Field.ftrs  (in C:\Data)", and the full path is
    ''' stored in Tag and the tooltip.
    ''' </summary>
    Private Sub UpdateToolStripWithCurrentDatabase(itemToUpdate As ToolStripItem, prefixText As String)

        Dim currentModel As Model = GetActiveModel(False)
        ' Here the model's database is compared to the database for new runs by reference, whereas
        ' ReadNetworkLayout compares their addresses.
        If currentModel IsNot Nothing AndAlso currentModel.Database IsNot FutureApp.DBForNewRuns Then
            Dim addr As String = currentModel.Database.Address
            With itemToUpdate
                .Text = prefixText & Path.GetFileName(addr) & "  (in " & Path.GetDirectoryName(addr) & ")"
                .Tag = addr
                .ToolTipText = addr
                .Enabled = True
            End With

        Else
            ' Without a usable database the item is disabled and its Tag is cleared, so the click
            ' handlers, which require a non-null Tag, do nothing.
            itemToUpdate.Text = prefixText & "<empty>"
            itemToUpdate.Tag = Nothing
            itemToUpdate.ToolTipText = "There is no active model, or the active model has not been previously saved."
            itemToUpdate.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' This handler receives clicks from the current-database item through Handles, and from each
    ''' MRU clone through AddHandler. The Tag address selects the target database, and a missing Tag
    ''' means no save.
    ''' </summary>
    Private Sub SaveAsToNamedDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsToCurrentDatabaseToolStripMenuItem.Click
        Try

            Dim senderItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
            If senderItem IsNot Nothing AndAlso senderItem.Tag IsNot Nothing Then
                SaveActiveModel(True, True, senderItem.Tag.ToString)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub OpenCurrentDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenCurrentDatabaseToolStripMenuItem.Click
        Try

            Dim senderItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
            If senderItem IsNot Nothing AndAlso senderItem.Tag IsNot Nothing Then
                ' The current database's address from Tag is opened in the database explorer.
                OpenDBExplorer(senderItem.Tag.ToString)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub OpenFromCurrentDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenFromCurrentDatabaseToolStripMenuItem.Click
        Try

            Dim senderItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
            If senderItem IsNot Nothing AndAlso senderItem.Tag IsNot Nothing Then
                ' The stored address is passed on so the model is opened from the current database
                ' instead of a browse location.
                FileOpen_Renamed(senderItem.Tag.ToString)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub SaveAsBrowseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsBrowseToolStripMenuItem.Click, BackstageSaveAsBrowseForDBButton.Click
        Try
            ' This call sets both flags with an empty address. Clicking a named database sets both
            ' flags with that database's address, and the in-current-database button below clears
            ' only the first flag.
            SaveActiveModel(True, True, "")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    Private Sub SaveAsInCurrentDBButton_Click(sender As System.Object, e As System.EventArgs) Handles BackstageSaveAsInCurrentDBButton.Click
        Try
            SaveActiveModel(False, True, "")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    Private Sub CloseToolStripButton_Click(sender As System.Object, e As EventArgs) Handles CloseToolStripButton.Click
        Try
            CloseActiveModel()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub
    Private Sub ExitToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles ExitToolStripButton.Click, BackstageExitButton.Click
        Try
            ' Closing the form runs its normal closing sequence; the backstage is still closed in
            ' Finally if Close throws.
            Me.Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            CloseBackStageIfOpen()
        End Try
    End Sub

    Private Sub EvvezoHomePageToolStripButton_Click(sender As Object, e As EventArgs) Handles EvvezoHomePageToolStripButton.Click
        Try
            ' This handler and the three below each open a fixed web address through
            ' Utilities.OpenURL and report failures the same way.
            Utilities.OpenURL("https://www.vendor.example")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub VideoTutorialsToolStripButton_Click(sender As Object, e As EventArgs) Handles VideoTutorialsToolStripButton.Click
        Try
            Utilities.OpenURL("https://www.vendor.example/video")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub TechnicalReferenceToolStripButton_Click(sender As Object, e As EventArgs) Handles TechnicalReferenceToolStripButton.Click
        Try
            Utilities.OpenURL("https://www.vendor.example/docs/FutureTechnicalReference.pdf")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub CustomerSupportToolStripButton_Click(sender As Object, e As EventArgs) Handles CustomerSupportToolStripButton.Click
        Try
            Utilities.OpenURL("https://support.vendor.example/support/home")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ChatBotToolStripButton_Click(sender As Object, e As EventArgs) Handles ChatBotToolStripButton.Click

        Try

            ' Each AIForm access goes through the property, so a window the user closed is
            ' replaced by a new, hidden form. A visible window is restored if minimized and
            ' brought to the front; otherwise the window is shown modelessly, owned by this form.
            If AIForm.Visible Then
                If AIForm.WindowState = FormWindowState.Minimized Then
                    AIForm.WindowState = FormWindowState.Normal
                End If
                AIForm.Activate()
            Else
                AIForm.Show(Me)
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

End Class
