Option Explicit On

#Region "Imports statements"

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports FutureGUIControls
Imports FutureGUIDocking
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.WinForms
Imports MindFusion.Diagramming.WinForms.Theming
Imports MindFusion.Common
Imports MindFusion.Common.WinForms
Imports SpreadsheetGear
Imports SpreadsheetGear.Advanced.Cells
Imports SpreadsheetGear.Data
Imports SpreadsheetGear.Windows.Forms
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports FutureUtilities

Imports FUTUREThemeClasses

#End Region

Partial Public Class frmMainV2
    Inherits Syncfusion.Windows.Forms.Tools.RibbonForm
#Region "Private Properties"

#End Region


#Region " Windows Form Designer generated code "

#Region "Explorer tab bar"

#End Region

#End Region


#Region "Empty Entity Menu Items"

    ''' <summary>
    ''' Removes childless entities from the active model, one entity type after another, asking once
    ''' per type. Every delete goes into one UserEdit, which is submitted only at the end. Each type
    ''' is scanned after the previous type's deletes have run, so it sees the model as those deletes
    ''' left it.
    ''' </summary>
    Private Sub DeleteEmptyEntitiesToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles DeleteEmptyEntitiesToolStripButton.Click
        'This form needs to find all the entities in the Run which have no lower items (wellsegments, networks, sub-models, nodes, leaves, etc...)
        'and then delete them. Primarily used for the removal of reservoirs with no entities below (i.e. no Wells) in them (BUG B-0279),
        'don't want to delete HCFields with no reservoirs or Reservoirs with no outgoing links either!
        'so only go a couple of layer "up" the Model hierarchy
        Dim ItemsToDelete As New List(Of EntityInModel)
        Try
            Dim activeModel As Model = GetActiveModel(False)

            If activeModel Is Nothing Then
                Exit Sub
            End If

            Dim ActuallyDeletedCount As Integer
            Dim FoundSomethingToDeleteCount As Integer
            Dim DeleteCount As Integer
            Using usr As New UserEdit(activeModel, "Deleting empty entities")
                For Each res As Reservoir In activeModel.Reservoirs
                    If res.WellSegments.Count = 0 Then
                        ItemsToDelete.Add(res)
                    End If
                Next
                ' DeleteCount is taken before the prompt, so it counts what was found, whether or
                ' not the user agrees to delete.
                DeleteCount = ItemsToDelete.Count 'just in case we want to add other entites to the DeleteItemsList at a later date. don't use the ItemsToDelete.count
                'For later
                If DeleteCount > 0 Then
                    FoundSomethingToDeleteCount += DeleteCount
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are " + CStr(DeleteCount) + " Reservoirs with no WellSegments. Do you wish to delete them all?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "FUTURES - deleting all Reservoirs with no WellSegments") Then
                        'Give the actual number of items which have been deleted.
                        'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                        ActuallyDeletedCount += ItemsToDelete.Count
                        For Each item As EntityInModel In ItemsToDelete
                            item.Delete(usr)
                        Next
                    End If
                    ' The list is cleared whether or not the user agreed, so the next entity type
                    ' starts from an empty list.
                    ItemsToDelete.Clear()
                End If

                For Each fld As HCField In activeModel.HCFields
                    If fld.Reservoirs.Count = 0 Then
                        ItemsToDelete.Add(fld)
                    End If
                Next
                DeleteCount = ItemsToDelete.Count 'just in case we want to add other entites to the DeleteItemsList at a later date. don't use the ItemsToDelete.count
                'For later
                If DeleteCount > 0 Then
                    FoundSomethingToDeleteCount += DeleteCount
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are " + CStr(DeleteCount) + " Fields with no Reservoirs. Do you wish to delete them all?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "FUTURES - deleting all Fields with no Reservoirs") Then
                        'Give the actual number of items which have been deleted.
                        'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                        ActuallyDeletedCount += ItemsToDelete.Count
                        For Each item As EntityInModel In ItemsToDelete
                            item.Delete(usr)
                        Next
                    End If
                    ItemsToDelete.Clear()
                End If

                Dim DeleteHeadNodeHashset As New HashSet(Of Node)
                Dim IsEmptyHashset As New HashSet(Of Node)
                Dim WhileCount As Integer
                ' Deleting empty nodes can leave their parents empty, so the scan repeats until a
                ' pass finds nothing. Only the first pass asks the user. Declining leaves the loop
                ' at once. The cap stops after 101 passes even if nodes are still found.
                Do
                    ' Both sets are refilled by GetIsEmptyOfWells on every pass. Without the
                    ' clears, a pass would try to delete nodes already deleted on the previous
                    ' pass.
                    DeleteHeadNodeHashset.Clear()  'Do this before getting the networks, just so that if you delete the whole network
                    IsEmptyHashset.Clear()
                    'the clears empty the hashsets. You wouldn't want ItAllNodes to be filled with nodes from the previous pass 
                    For Each net As Network In activeModel.Networks
                        net.HeadNode.GetIsEmptyOfWells(DeleteHeadNodeHashset, IsEmptyHashset)
                    Next
                    DeleteCount = DeleteHeadNodeHashset.Count 'just in case we want to add other entites to the DeleteItemsList at a later date. don't use the ItemsToDelete.count
                    'For later
                    If DeleteCount > 0 Then
                        ' This adds up across passes, so one node delete that cascades through
                        ' three passes is counted three times.
                        FoundSomethingToDeleteCount += DeleteCount
                        ' The prompt shows only the first pass's count, and later passes may find
                        ' more, hence "at least". WhileCount > 0 skips the prompt on every pass
                        ' after the first.
                        If WhileCount > 0 OrElse MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are at least " + CStr(DeleteCount) + " Nodes with no lower WellSegments. Do you wish to delete them all?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "FUTURES - deleting all Nodes with no WellSegments") Then
                            'Give the actual number of items which have been deleted.
                            'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                            ActuallyDeletedCount += DeleteHeadNodeHashset.Count
                            For Each item As Node In DeleteHeadNodeHashset
                                item.Delete(usr) 'won;t get to here until after at least one UserEdit has been submitted to make some empty nodes
                            Next
                        Else
                            Exit Do
                        End If
                    End If
                    WhileCount += 1
                Loop Until DeleteCount = 0 Or WhileCount > 100

                ' Networks are scanned after the node passes, so IsEmpty is read after those node
                ' deletes.
                For Each net As Network In activeModel.Networks
                    If net.IsEmpty Then
                        ItemsToDelete.Add(net)
                    End If
                Next
                DeleteCount = ItemsToDelete.Count 'just in case we want to add other entites to the DeleteItemsList at a later date. don't use the ItemsToDelete.count
                'For later
                If DeleteCount > 0 Then
                    FoundSomethingToDeleteCount += DeleteCount
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are " + CStr(DeleteCount) + " empty Networks. Do you wish to delete them all?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "FUTURES - deleting empty Networks") Then
                        'Give the actual number of items which have been deleted.
                        'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                        ActuallyDeletedCount += ItemsToDelete.Count
                        For Each item As EntityInModel In ItemsToDelete
                            item.Delete(usr) 'won;t get to here until after at least one UserEdit has been submitted to make some empty nodes
                        Next
                    End If
                    ItemsToDelete.Clear()
                End If

                For Each prj As Project In activeModel.Projects
                    If prj.IsEmpty Then
                        ItemsToDelete.Add(prj)
                    End If
                Next
                DeleteCount = ItemsToDelete.Count 'just in case we want to add other entites to the DeleteItemsList at a later date. don't use the ItemsToDelete.count
                'For later
                If DeleteCount > 0 Then
                    FoundSomethingToDeleteCount += DeleteCount
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are " + CStr(DeleteCount) + " empty Projects. Do you wish to delete them all?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "FUTURES - deleting empty Projects") Then
                        'Give the actual number of items which have been deleted.
                        'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                        ActuallyDeletedCount += ItemsToDelete.Count
                        For Each item As EntityInModel In ItemsToDelete
                            item.Delete(usr) 'won;t get to here until after at least one UserEdit has been submitted to make some empty nodes
                        Next
                    End If
                    ItemsToDelete.Clear()
                End If

                For Each PG As ProjectGroup In activeModel.ProjectGroups
                    If PG.IsEmpty Then
                        ItemsToDelete.Add(PG)
                    End If
                Next
                DeleteCount = ItemsToDelete.Count 'just in case we want to add other entites to the DeleteItemsList at a later date. don't use the ItemsToDelete.count
                'For later
                If DeleteCount > 0 Then
                    FoundSomethingToDeleteCount += DeleteCount
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are " + CStr(DeleteCount) + " empty Projects Groups. Do you wish to delete them all?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "FUTURES - deleting empty Project Groups") Then
                        'Give the actual number of items which have been deleted.
                        'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                        ActuallyDeletedCount += ItemsToDelete.Count
                        For Each item As EntityInModel In ItemsToDelete
                            item.Delete(usr) 'won;t get to here until after at least one UserEdit has been submitted to make some empty nodes
                        Next
                    End If
                    ItemsToDelete.Clear()
                End If

                For Each rg As ReportingGroup In activeModel.ReportingGroups
                    If rg.IsEmpty Then
                        ItemsToDelete.Add(rg)
                    End If
                Next
                DeleteCount = ItemsToDelete.Count
                If DeleteCount > 0 Then
                    FoundSomethingToDeleteCount += DeleteCount
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are " + CStr(DeleteCount) + " empty Reporting Groups. Do you wish to delete them all?",
                                                                      MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                                                      "FUTURES - deleting empty Project Groups") Then
                        'Give the actual number of items which have been deleted.
                        'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                        ActuallyDeletedCount += ItemsToDelete.Count
                        For Each item As EntityInModel In ItemsToDelete
                            item.Delete(usr)
                        Next
                    End If
                    ItemsToDelete.Clear()
                End If

                For Each cat As Category In activeModel.Categories
                    If cat.EntitiesWithMyValue.Count = 0 Then
                        ItemsToDelete.Add(cat)
                    End If
                Next
                'OK, before we delete a special sales category, we need to check that it's not being used by a node to define the NSP models
                For Each nw As Network In activeModel.Networks
                    If nw.NetworkType = Network.NetworkTypeList.ftProduction Then
                        For Each nd As Node In nw.Nodes
                            ' Only sales points are checked, so other nodes never need
                            ' CategoryForSalesAllocation.
                            If nd.IsSalesPoint Then 'save ourselves a pile of time and complexity if we can
                                Dim salescat = nd.CategoryForSalesAllocation
                                If salescat IsNot Nothing AndAlso ItemsToDelete.Contains(salescat) Then
                                    ItemsToDelete.Remove(salescat)
                                End If
                            End If
                        Next
                    End If
                Next

                DeleteCount = ItemsToDelete.Count
                If DeleteCount > 0 Then
                    FoundSomethingToDeleteCount += DeleteCount
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are " + CStr(DeleteCount) + " empty Categories. Do you wish to delete them all?",
                                                                      MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                                                      "FUTURES - deleting empty Categories") Then
                        'Give the actual number of items which have been deleted.
                        'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                        ActuallyDeletedCount += ItemsToDelete.Count
                        For Each item As EntityInModel In ItemsToDelete
                            item.Delete(usr)
                        Next
                    End If
                    ItemsToDelete.Clear()
                End If

                ' Categorisations are scanned after empty categories have been deleted, so one
                ' that had only empty categories is judged after those deletes.
                For Each cxn As Categorisation In activeModel.Categorisations
                    If cxn.Categories.Count = 0 Then
                        ItemsToDelete.Add(cxn)
                    End If
                Next
                DeleteCount = ItemsToDelete.Count
                If DeleteCount > 0 Then
                    FoundSomethingToDeleteCount += DeleteCount
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("There are " + CStr(DeleteCount) + " empty Categorisations. Do you wish to delete them all?",
                                                                      MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                                                      "FUTURES - deleting empty Categorisations") Then
                        'Give the actual number of items which have been deleted.
                        'Deleteing items with lower items in toher threads which are not microupdated (yes I know such a thing is a design flaw.) might also change the number
                        ActuallyDeletedCount += ItemsToDelete.Count
                        For Each item As EntityInModel In ItemsToDelete
                            item.Delete(usr)
                        Next
                    End If
                    ItemsToDelete.Clear()
                End If


                ' This shows only when nothing of any type was found. If items were found but the
                ' user declined them all, no message is shown.
                If FoundSomethingToDeleteCount = 0 Then
                    EvvezoTaskDialog.EvvezoMsgBox("All Reservoirs, Fields, Projects, Project Group are non-empty, so none have been deleted.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "FUTURES - deleting empty Entities")
                End If

                ' If nothing was deleted, the UserEdit is disposed without being submitted, and no
                ' user-action event is raised.
                If ActuallyDeletedCount > 0 Then
                    'We should have done a deleted at least somethinng now. 
                    usr.SubmitGroupToDbForUndoChanges()
                    activeModel.RaiseUserActionCompletedEvent(Me)
                End If

            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the approvals dialog for the selected run when the models dock is active. When the
    ''' databases dock is active, it opens for the selected database item, or for the whole database
    ''' if no item is selected.
    ''' </summary>
    Private Sub ModelApprovalsToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles ModelApprovalsToolStripButton.Click
        Try
            'we create a new instance so as we do not have to close it before reopening it, at a later stage
            'Also,must be on the same stack as the form that calls it.
            Using frm As New frmFreezeRun
                ' If neither dock is active, or nothing was found, the dialog is still shown
                ' without Initialize having been called.
                If ActiveDock Is ModelsDockPage Then
                    ' ?(False) yields Nothing when there is no active model, instead of throwing.
                    Dim runToFreeze As DatabaseRun = GetActiveModel(False)?(False)
                    If runToFreeze IsNot Nothing Then
                        frm.Initialize(runToFreeze)
                    End If
                ElseIf ActiveDock Is DatabasesDockPage Then
                    'Show the real database OR the copied version abd available from the 'full list' tab
                    Dim dbToFreeze As Explorer = GetActiveDBExplorer()
                    If dbToFreeze IsNot Nothing Then
                        If dbToFreeze.SelectedDBItem IsNot Nothing Then 'we are in the full list tab
                            frm.Initialize(dbToFreeze.SelectedDBItem)
                        Else
                            frm.Initialize(dbToFreeze.Database)
                        End If
                    End If
                End If
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


#End Region


#Region "Help Menu Items"

    Private Sub HelpContentsToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles HelpContentsToolStripButton.Click
        Try
            System.Windows.Forms.Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace, HelpNavigator.TableOfContents)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub HelpSearchToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles HelpSearchToolStripButton.Click
        Try
            ' An empty search string opens the Find page with no term filled in.
            System.Windows.Forms.Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace, HelpNavigator.Find, "")
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region


#Region "Form events and methods"

    Private Sub ReleaseNotesToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReleaseNotesToolStripButton.Click
        Try
            ShowChangeLog()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub frmMainV2_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        Try
            Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.TableOfContents)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub frmMainV2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A second session closes before fMainForm, FutureApp or any settings are touched.
            If m_IsSecondSessionFromDoubleClicking Then
                Me.Close()
                Exit Sub
            End If

            ' fMainForm is set first so code run later in this load can reach the main form.
            fMainForm = Me
            Me.SetHelpTopicID(Me, 2000)

            UpdateFuturesImagesWithOilColor()

            FutureApp = New FUTUREApplication()

            m_MRUDatabases = New MenuItemsMRUList(MyFutureUserSettings.GetMRU("Databases"), Me.OpenDatabaseToolStripDropDownButton, False)
            m_MRUFutureModels = New MenuItemMRUListDoubleEntry(MyFutureUserSettings.GetMRU("ModelsInDatabases"), Me.OpenModelToolStripDropDownButton, False)

            ' A blank or unreadable stored alignment falls back to defaults. The stored XML is
            ' left as it is.
            If String.IsNullOrWhiteSpace(MyFutureUserSettings.MapAlignmentXML) Then
                m_defaultMapAlignment = New MapAlignmentSettings()
            Else
                Try
                    m_defaultMapAlignment = FileUtilities.DeserializeFromXMLString(Of MapAlignmentSettings)(MyFutureUserSettings.MapAlignmentXML)
                Catch ex As Exception
                    m_defaultMapAlignment = New MapAlignmentSettings()
                End Try

            End If

            EnsureUtilityDirectoryExists()

            StartBackgroundThreadForJITcompilation()

            Me.Left = MyFutureUserSettings.MainFormLeft
            Me.Top = MyFutureUserSettings.MainFormTop
            Me.Width = MyFutureUserSettings.MainFormWidth
            Me.Height = MyFutureUserSettings.MainFormHeight
            ' The saved bounds may lie off screen, for example after a monitor change, so they are
            ' fitted to the visible area before the form is shown.
            FormTools.ConstrainSizeToVisibleScreenArea(Me)
            Me.RibbonControlAdv1.SelectedTab = FileToolStripTabItem
            Me.Show()

            ' SafeStart is set when a previous load failed (see the Catch below). On this start
            ' the quick access toolbar settings are deleted. The version prompt, the command-line
            ' file and the start-up preference are all skipped. The flag is cleared and saved at
            ' once, so only one start runs in safe mode.
            If MyFutureUserSettings.SafeStart Then
                DeleteQuickAccessToolbarUserSettings()
                MyFutureUserSettings.SafeStart = False
                MyFutureUserSettings.Save()
            Else
                Dim versionNow As String = My.Application.Info.Version.ToString
                ' The new version is saved before the prompt, so the change-log question appears
                ' once per version even if loading fails later.
                If Not MyFutureUserSettings.LastStartedVersionString.Equals(versionNow, StringComparison.Ordinal) Then
                    MyFutureUserSettings.LastStartedVersionString = versionNow
                    MyFutureUserSettings.Save()
                    If EvvezoTaskDialog.ShowUserPrompt(Me, "Do you want to view the recent changes?", New String() {"Yes", "No"}, "Yes", "",
                                                         "FUTURES was updated to version " + versionNow, "") = "Yes" Then
                        ShowChangeLog()
                    End If
                End If

                LoadQuickAccessToolbar()

                Dim strStartupFileFromWindowsExplorer As String = String.Empty
                ' The first command-line argument is taken as a file path and overrides the
                ' start-up preference.
                If My.Application.CommandLineArgs.Count > 0 Then
                    strStartupFileFromWindowsExplorer = My.Application.CommandLineArgs(0)
                End If

                If Not String.IsNullOrWhiteSpace(strStartupFileFromWindowsExplorer) Then
                    FileOpen_Renamed(strStartupFileFromWindowsExplorer)
                Else
                    Select Case StartUpPreference
                        Case StartUpPreferences.NewRun
                            ' With authorisation from a database, NewRun opens that database
                            ' instead of creating a model. If the file is missing, nothing is
                            ' opened.
                            If MyFutureUserSettings.AuthorisationFromDatabase Then
                                If File.Exists(MyFutureUserSettings.DatabaseForLicenseAuthorisation) Then
                                    FileOpen_Renamed(MyFutureUserSettings.DatabaseForLicenseAuthorisation)
                                End If
                            Else
                                CreateNewModel()
                            End If
                        Case StartUpPreferences.MostRecentDatabase
                            If File.Exists(MyFutureUserSettings.MostRecentDatabase) Then
                                FileOpen_Renamed(MyFutureUserSettings.MostRecentDatabase)
                            End If
                        Case StartUpPreferences.MostRecentRun
                            ' If the database file exists but the run is not found, the database
                            ' is opened instead. If the file is missing or the database cannot be
                            ' resolved, nothing is opened.
                            If File.Exists(MyFutureUserSettings.MostRecentDatabase) Then
                                Dim db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(MyFutureUserSettings.MostRecentDatabase)
                                If db IsNot Nothing Then
                                    Dim run As DatabaseRun = db.DatabaseRunFromLongName(MyFutureUserSettings.MostRecentRun)
                                    If run IsNot Nothing Then
                                        run.Open()
                                    Else
                                        EvvezoTaskDialog.EvvezoMsgBox("Unable To find the most recent run from your previous session, '" + MyFutureUserSettings.MostRecentRun + "'. You will be shown the Open Run dialog instead.", MsgBoxStyle.OkOnly, "Evvezo FUTURES")
                                        FileOpen_Renamed(MyFutureUserSettings.MostRecentDatabase)
                                    End If
                                End If
                            End If
                    End Select
                End If
            End If

            ' The property is read only so that the undo database is set up now rather than on
            ' first use.
            Dim dumVar As FUTUREDatabase = FutureApp.DBForUndoChanges 'Just set it up for later
            RefreshMenuItemsAndToolstrips()

            Utilities.SetMicePointers(Cursors.Default)

            ' Only warns when the process is not using server GC. Loading carries on either way.
            ' Mono has no server GC (its IsServerGC is always False), so the check is for the .NET Framework only.
            If GCSettings.IsServerGC = False AndAlso Type.GetType("Mono.Runtime") Is Nothing Then
                EvvezoTaskDialog.EvvezoMsgBox("Problem with memory management (i.e. IsServerGC = FALSE). Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ", MsgBoxStyle.Critical, "Evvezo FUTURES")
            End If

            ' this code solves the problem with have an unrecognized title bar while starting
            ' if the form was not maximized and hence minimized
            If Me.WindowState = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Normal
                Me.Height = Me.Height - 1
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.Height = Me.Height - 1
            End If

        Catch ex As Exception
            ' Any failure marks the next start as safe. A failure while saving is swallowed so
            ' that the original error is still reported.
            Try
                MyFutureUserSettings.SafeStart = True
                MyFutureUserSettings.Save()
            Catch exx As Exception

            End Try

            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Help is looked up by topic id, passed as a keyword string. For example, 2000 becomes "2000".
    ''' </summary>
    Public Sub SetHelpTopicID(ByVal ctl As Control, ByVal helpTopicID As Integer)
        With HelpProvider1
            .SetShowHelp(ctl, True)
            .SetHelpNavigator(ctl, HelpNavigator.TopicId)
            .SetHelpKeyword(ctl, helpTopicID.ToString())
        End With
    End Sub

    ''' <summary>
    ''' Errors here are swallowed so that start-up goes on. The folder box is blanked so the user
    ''' has to choose a folder. The folder is not checked again after the dialog closes.
    ''' </summary>
    Private Sub EnsureUtilityDirectoryExists()
        Try
            If My.Computer.FileSystem.DirectoryExists(FutureApp.UtilityDirectory) = False Then
                EvvezoTaskDialog.EvvezoMsgBox("FUTURES needs to know which folder it should use to store temporary utility files. You will be prompted for a suitable location. (If you wish, later on, to change the folder, click on 'Tools/Option...').", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Using frm As New frmOptions()
                    frm.utilityFolderBox.Text = ""
                    frm.ShowDialog(Me)
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Defaults: with no name the model keeps its own name, with no database it uses DBForNewRuns,
    ''' and with no folder id it gets folder "1". The new model is added to the GUI before it is
    ''' returned.
    ''' </summary>
    Friend Function CreateNewModel(Optional ByVal ModelName As String = "",
                                   Optional ByVal ModelDB As FUTUREDatabase = Nothing,
                                   Optional ByVal ModelDBFolderID As String = "") As Model

        Utilities.SetMicePointers(Cursors.WaitCursor)

        CreateNewModel = New Model(True)

        With CreateNewModel 'we do not want to keep type the Module suffix.
            If Not String.IsNullOrWhiteSpace(ModelName) Then
                .Name = ModelName
            End If

            .SetUpScenarioNetworkEtcForNewRun()

            If ModelDB Is Nothing Then
                .SetDatabase(FutureApp.DBForNewRuns)
            Else
                .SetDatabase(ModelDB)
            End If

            If String.IsNullOrWhiteSpace(ModelDBFolderID) Then
                .FolderID = CStr(1)
            Else
                .FolderID = ModelDBFolderID
            End If

        End With

        Me.AddModelGUI(CreateNewModel)

        Utilities.SetMicePointers(Cursors.Default)

    End Function

    ''' <summary>
    ''' Closes every model first. If any model refuses, the close is cancelled, IsClosing is reset,
    ''' and no settings are saved. Any exception still lets the form close, with the globals
    ''' cleared.
    ''' </summary>
    Private Sub frmMainV2_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            e.Cancel = False
            IsClosing = True
            Dim i As Integer
            ' Closing a model removes it from FutureApp.Models, so the loop walks backwards by
            ' index. With 3 models it visits indices 2, 1, 0, and each removal leaves the lower
            ' indices valid.
            For i = FutureApp.Models.Count To 1 Step -1
                'Me method is used, rather than a for each loop, because if any open module cancels the close, itll be removed frm the FutureApp.Model colection anyway
                'and it's an error to try to remove an item in a for each loop from the loop itself
                'As always, going backwards is the answer. No nasty reversed positional syncing behind the scenes. that's just faffo
                Dim modelClosing As Model = FutureApp.Models.Item(i - 1)
                If modelClosing IsNot Nothing Then
                    If CloseModel(modelClosing, True) = False Then
                        e.Cancel = True
                        IsClosing = False
                        Exit Sub
                    End If
                End If
            Next i

            ' Docks are closed only after all models have agreed to close.
            For Each dock As FutureGUIDock In Me.m_TabsAndDocksMap.Values
                dock.CloseAllDockedControls()
            Next

            ' The bounds of a minimized window are not saved, so the previous normal bounds are
            ' kept for the next start.
            If Me.WindowState <> FormWindowState.Minimized Then
                MyFutureUserSettings.MainFormLeft = Me.Left
                MyFutureUserSettings.MainFormTop = Me.Top
                MyFutureUserSettings.MainFormWidth = Me.Width
                MyFutureUserSettings.MainFormHeight = Me.Height
            End If

            MyFutureUserSettings.Save()

            'Now save the toolstrip buttons in the user settings
            SaveQuickAccessToolbar()

            Utilities.SetMicePointers(Cursors.WaitCursor)

            ' Each database finishes its queued background transactions before FutureApp shuts
            ' down.
            For Each MyDatabase As FUTUREDatabase In FutureApp.FutureDatabasesInUse
                MyDatabase.PauseUntilBackgroundTransactionsExecuted("Pausing on application Exit")
            Next

            FutureApp.ShutDown()

            'Close the child forms (most notably we need to shut down the Network Map windows
            For Each ChildForm As System.Windows.Forms.Form In Me.MdiChildren
                ' Me is skipped so the form does not call Close on itself while already closing.
                If ChildForm IsNot Me Then
                    ChildForm.Close()
                End If
            Next

            ' The globals are cleared on both paths, so nothing reaches the application through
            ' them after closing.
            fMainForm = Nothing
            FutureApp = Nothing

        Catch ex As Exception
            fMainForm = Nothing
            FutureApp = Nothing
        End Try

    End Sub

    Private Sub CalculateToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveWithCalcOnFileTabToolStripButton.Click, SaveWithCalcOnHomeTabToolStripButton.Click
        Try
            Me.ShowCalculateModelDialog(GetActiveModel(True))
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns Cancel without showing the dialog when there is no model or the user lacks calculate
    ''' privileges in the model's database. Otherwise it returns whatever the calculation dialog
    ''' returns.
    ''' </summary>
    Public Function ShowCalculateModelDialog(modelToCalculate As Model) As DialogResult
        If modelToCalculate Is Nothing Then
            EvvezoTaskDialog.ShowInformationMessage(Me, "There is no open model to calculate.", "", "", "")
            Return Windows.Forms.DialogResult.Cancel
        End If

        If Not modelToCalculate.Database.CalculatePrivs Then
            EvvezoTaskDialog.ShowWarningMessage(Me, String.Format("You do not have 'Calculate Forecasts' privileges in the database '{0}'.", modelToCalculate.Database.Address),
                        "Insufficient Privileges", "", "(To check your privileges, go to 'File' tab, and click on 'Users and Admins')")
            Return Windows.Forms.DialogResult.Cancel
        End If

        Using frmfinalform As New finalform(modelToCalculate)
            Return frmfinalform.ShowDialog(Me)
        End Using
    End Function

#End Region 'Form events and subs

End Class
