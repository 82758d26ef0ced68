' Keeps the main tab control, its dock pages and the ribbon's map-layout tools in step with
' whichever model or map is active. The selected tab of MainTabControlAdv decides ActiveDock, the
' models dock's active control decides the active model GUI, and that GUI's ActiveMap is the
' target of every map-layout handler. Model GUIs are registered in ModelAndGUIMap, keyed by model:
' AddModelGUI adds entries, and CloseModel removes one only when the model's own confirmed delete
' succeeds. Each map handler looks up the active map again on every click, does nothing when there
' is none, and sends exceptions to Utilities.ErrorsFromGUI. Alignment settings chosen in a dialog
' can become a form-wide default that is pushed to every open map.
Imports FUTUREThemeWinForms
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms

Partial Public Class frmMainV2
    Inherits Syncfusion.Windows.Forms.Tools.RibbonForm

#Region "GUIC List and Dock Page Control"
    Private Delegate Sub SubWithDoubleAndStringParam(DoubleParam As Double, StringParam As String)

    Private Delegate Sub SubWithStringParam(StringParam As String)

#End Region

#Region "Main Tab Container"

    ''' <summary>
    ''' Runs whenever the user switches top-level tabs. It re-applies the newly selected dock's
    ''' active control, then refreshes the header and the ribbon state. If the databases tab opens
    ''' with an empty dock while a model is found, it also opens an explorer for
    ''' FutureApp.ActiveModel's database address.
    ''' </summary>
    Private Sub MainTabControlAdv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MainTabControlAdv.SelectedIndexChanged
        Try
            Dim NewActiveDock = GetDock(MainTabControlAdv.SelectedTab)

            NewActiveDock.ActiveDockedControl = NewActiveDock.ActiveDockedControl 'use this setter to properly set the window docking styles.

            RefreshFormHeader(False)
            UpdateMenuVisibility()
            ' True is passed so that the model is still found here. The databases tab is selected
            ' at this point, so GetActiveModelGUI(False) would return Nothing because ActiveDock
            ' is not ModelsDockPage.
            If (MainTabControlAdv.SelectedTab Is DatabasesTabPageAdv) AndAlso (DatabasesDockPage.IsDockEmpty) AndAlso (GetActiveModel(True)?.IsOpen IsNot Nothing) Then
                FindExplorerInMDI(FutureApp.ActiveModel.Database.Address)
            End If

        Catch ex As Exception
            ' Exceptions are reported through Utilities.ErrorsFromGUI instead of escaping the
            ' event handler.
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the dock on the selected tab drives the header. Caption changes in background docks are
    ''' ignored until their tab is selected, and then SelectedIndexChanged refreshes the header.
    ''' </summary>
    Private Sub ActiveCaptionChanged_Handler(sender As Object, e As FutureEventArgs) Handles DatabasesDockPage.ActiveCaptionChanged, ModelsDockPage.ActiveCaptionChanged, ChartsDockPage.ActiveCaptionChanged, ReportsDockPage.ActiveCaptionChanged
        If sender Is ActiveDock Then RefreshFormHeader(False)
    End Sub

    ''' <summary>
    ''' Only the charts and reports docks hand focus back. When either becomes empty while it is the
    ''' visible dock and the models dock still holds controls, the models tab is selected. The
    ''' databases and models docks emptying leaves the tab unchanged.
    ''' </summary>
    Private Sub LastDockableControlClosed_Handler(sender As Object, e As FutureEventArgs) Handles DatabasesDockPage.LastDockableControlClosed, ModelsDockPage.LastDockableControlClosed, ChartsDockPage.LastDockableControlClosed, ReportsDockPage.LastDockableControlClosed
        If (sender Is ActiveDock) AndAlso (Not ModelsDockPage.IsDockEmpty) Then
            If (sender Is ChartsDockPage) OrElse (sender Is ReportsDockPage) Then
                ActiveDock = ModelsDockPage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decide whether menus should be active or not R08g.
    ''' </summary>
    ''' <remarks>Also make the appropriate tab active.</remarks>
    Friend Sub UpdateMenuVisibility()
        ' Enabling is all or nothing over the map-layout ribbon panel and depends only on whether
        ' a map is active. When a map is active, the three alignment checkboxes are synced to it.
        Dim ActiveMap = GetActiveMap()

        If ActiveMap Is Nothing Then
            SetRibbonTabItemsEnabledState(MapLayoutToolStripTabItem, False)
            ' With no map the checkboxes keep their last checked state; they are only disabled.
            Exit Sub
        End If

        SetRibbonTabItemsEnabledState(MapLayoutToolStripTabItem, True)
        ' The checkbox values are read through a MapAlignmentSettings snapshot built from the map
        ' GUI, not from the map directly.
        Dim currentMapAlignment As New MapAlignmentSettings(ActiveMap.mapGUI)
        SnapToGridToolStripCheckBox.Checked = currentMapAlignment.SnapToGrid
        ShowGridlinesToolStripCheckBox.Checked = currentMapAlignment.ShowGrid
        PreventOverlapToolStripCheckBox.Checked = currentMapAlignment.RestrictOverlap
        currentMapAlignment = Nothing

    End Sub

    ''' <summary>
    ''' Only the panel's direct child controls are toggled; nested controls follow their parent's
    ''' Enabled state through WinForms.
    ''' </summary>
    Private Sub SetRibbonTabItemsEnabledState(tabItem As Syncfusion.Windows.Forms.Tools.ToolStripTabItem, AreItemsEnabled As Boolean)
        Dim tabItemEx = tabItem
        For Each tabItemControl As Control In tabItemEx.Panel.Controls
            tabItemControl.Enabled = AreItemsEnabled
        Next
    End Sub

    ''' <summary>
    ''' Passes False, so this returns Nothing unless the models tab is visible. As a result the map
    ''' tools are disabled on the databases, charts and reports tabs.
    ''' </summary>
    Friend Function GetActiveMap() As IModelViewMap
        Dim activeModelGUI = GetActiveModelGUI(False)
        If activeModelGUI IsNot Nothing Then
            Return activeModelGUI.ActiveMap
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Active Objects and Utilities"

    ''' <summary>
    ''' Finds out what GUI is active.
    ''' </summary>
    Public Property ActiveDockedControl() As FutureGUIDockableControl
        Get
            ' Reads through the selected dock; with no tab selected there is no active control.
            If ActiveDock IsNot Nothing Then
                Return ActiveDock.ActiveDockedControl
            Else : Return Nothing
            End If
        End Get

        Set(ByVal Value As FutureGUIDockableControl)
            ' Value must not be Nothing, since its ParentDock is read unconditionally. The dock's
            ' tab is selected first, then the control is activated inside that dock. A control
            ' with no parent dock is ignored.
            Dim DockOfControlToActivate = Value.ParentDock
            If DockOfControlToActivate IsNot Nothing Then
                ActiveDock = DockOfControlToActivate
                DockOfControlToActivate.ActiveDockedControl = Value
            End If

        End Set

    End Property

    Public Property ActiveDock As FutureGUIDock
        Get
            ' There is no backing field: the active dock is always derived from the selected tab,
            ' so it always matches what the user sees.
            If MainTabControlAdv.SelectedTab IsNot Nothing Then Return GetDock(MainTabControlAdv.SelectedTab) Else Return Nothing
        End Get
        Set(value As FutureGUIDock)
            ' Selecting the tab mapped to the dock raises SelectedIndexChanged when the tab
            ' actually changes, which runs the refresh logic above.
            Dim TabPageAssociatedWithDock = GetTabPage(value)
            MainTabControlAdv.SelectedTab = TabPageAssociatedWithDock
        End Set

    End Property

    ''' <summary>
    ''' Returns the model whose tab is active.
    ''' </summary>
    ''' <remarks>Could be used instead of MyApp.ActiveModel</remarks>
    Public Function GetActiveModel(IsHiddenTabAllowed As Boolean) As Model
        ' Returns the model represented by the active model GUI, or Nothing under the same
        ' conditions as GetActiveModelGUI.
        Dim ActiveModelGUI As ModelMainGUIControl = GetActiveModelGUI(IsHiddenTabAllowed)

        If ActiveModelGUI IsNot Nothing Then
            Return ActiveModelGUI.ModelRepresented
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the main GUI form of the active model in the main GUI pane.
    ''' </summary>
    Public Function GetActiveModelGUI(IsHiddenTabAllowed As Boolean) As ModelMainGUIControl
        ' With IsHiddenTabAllowed True, the models dock's active control is returned even while
        ' another tab is on top. With False, it is returned only while the models dock is active.
        ' TryCast yields Nothing when the docked control is some other type.
        If IsHiddenTabAllowed OrElse ActiveDock Is ModelsDockPage Then
            Return TryCast(ModelsDockPage.ActiveDockedControl, ModelMainGUIControl)
        End If
        Return Nothing
    End Function


    Public Function GetActiveDBExplorer() As Explorer
        ' An explorer is returned only while the databases tab is the visible one.
        If ActiveDock Is DatabasesDockPage Then
            Return TryCast(DatabasesDockPage.ActiveDockedControl, Explorer)
        End If
        Return Nothing
    End Function

#End Region

#Region "GUIs"



    Public Function GetModelGUI(ByVal modelToFind As Model) As ModelMainGUIControl
        Dim modelWithGUI As ModelMainGUIControl = Nothing
        ' Returns Nothing for a model that was never registered, such as one whose UseGUIs is
        ' False, or one already closed.
        If ModelAndGUIMap.TryGetValue(modelToFind, modelWithGUI) Then
            Return modelWithGUI
        End If
        Return Nothing
    End Function

    Public Sub AddModelGUI(ByVal newModel As Model)
        ' Models that do not use GUIs never get an entry, so the later lookups simply skip them.
        If newModel Is Nothing OrElse Not newModel.UseGUIs Then Exit Sub

        Dim newModelGUI = New ModelMainGUIControl(newModel)
        ' ModelAndGUIMap is the registry read by GetModelGUI, CloseModel and
        ' ApplyAlignmentSettingsToAllOpenMaps.
        ModelAndGUIMap.Add(newModel, newModelGUI)

        'Show the Model GUI on the main form. 
        newModelGUI.ShowOnMainForm(ModelsDockPage)
        ' Each newly added model brings the ribbon back to the home tab.
        RibbonControlAdv1.SelectedTab = HomeToolStripTabItem
        ' Bounds for maps in the older format are generated before the startup settings may
        ' display a map view.
        UpdateDiagramMapsLoadedFromOldDBFormat(newModelGUI)
        ApplyUserModelStartupSettings(newModelGUI)

    End Sub

    Private Sub UpdateDiagramMapsLoadedFromOldDBFormat(modelGUIToUpdate As ModelMainGUIControl)
        ' TryCast filters out the non-map views. Only maps whose map model was loaded from the
        ' older database format get bounds generated.
        For Each modelViewControl As ModelViewControl In modelGUIToUpdate.GetModelViews()
            Dim modelViewMap As IModelViewMap = TryCast(modelViewControl, IModelViewMap)

            If modelViewMap IsNot Nothing AndAlso modelViewMap.EntityRepresented.MapModel.IsLoadedFromOldDBFormat Then
                modelViewMap.mapGUI.GenerateBoundsForOlderFormats()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Apply the model-sitch startup settings for the newly-loaded model to the main form.
    ''' </summary>
    Public Sub ApplyUserModelStartupSettings(ByVal modelGUI As ModelMainGUIControl)
        ' The startup choice is read from fMainForm.RunStartUpItem. None leaves the GUI as it was
        ' shown. Networks opens the first network's map, so a model with no networks shows nothing
        ' extra.
        Select Case fMainForm.RunStartUpItem
            Case RunStartUpItems.None

            Case RunStartUpItems.Reservoirs
                modelGUI.DisplayMapView(modelGUI.ModelRepresented.MyReservoirsContainer)

            Case RunStartUpItems.WellApprovalManager
                modelGUI.DisplayApprovalsView()

            Case RunStartUpItems.Networks
                Dim firstNetwork As Network = modelGUI.ModelRepresented.Networks.FirstOrDefault
                If firstNetwork IsNot Nothing Then modelGUI.DisplayMapView(firstNetwork)
        End Select
    End Sub

    ''' <summary>
    ''' Closes the tab corresponding to the model passed.
    ''' </summary>
    ''' <returns>True if the tab was successfully closed or false if the user selects No or Cancel.</returns>
    Friend Function CloseModel(ByVal modelToRemove As Model, AsPartOfExit As Boolean) As Boolean

        ' Refresh is suspended before the delete call, which may show a save prompt.
        Dim modelGUI As ModelMainGUIControl = Nothing
        'Freeze the GUI from being updated. That should speed up closing if a lot of tabs/items are open.
        If ModelAndGUIMap.TryGetValue(modelToRemove, modelGUI) Then
            modelGUI.IsGUIRefreshSuspended = True
        End If

        'Delete the model. This can show a dialog asking the user to save.
        Dim deletedFromGUI = modelToRemove.DeleteFromGUISubjectToConfirmation(AsPartOfExit)

        ' On success the registry entry is removed and the GUI closed. On No or Cancel the
        ' suspension is lifted so the GUI updates again. A model with no registered GUI still goes
        ' through the delete, and its result is returned.
        If modelGUI IsNot Nothing Then
            'Remove Model GUIs.
            If deletedFromGUI Then
                ModelAndGUIMap.Remove(modelToRemove)
                modelGUI.Close()
            Else
                modelGUI.IsGUIRefreshSuspended = False
            End If
        End If
        Return deletedFromGUI
    End Function

    ''' <summary>
    ''' Close  the active model.
    ''' </summary>
    Private Sub CloseActiveModel()

        ' Passes False, so nothing closes unless the models tab is visible.
        Dim SelectedModel As Model = GetActiveModel(False)
        If SelectedModel IsNot Nothing Then CloseModel(SelectedModel, False)

    End Sub

#End Region

#Region "Events"


    Private Sub frmMainV2_DpiChanged(sender As Object, e As DpiChangedEventArgs)

    End Sub

    Private Sub RibbonControlAdv1_DpiChangedAfterParent(sender As Object, e As EventArgs)

    End Sub


    ''' <summary>
    ''' Cancelling the dialog changes nothing. On OK, an undo point for the map entity is created
    ''' before the color is written, so undo restores the previous color.
    ''' </summary>
    Private Sub BackgroundColorToolStripButton_Click(sender As Object, e As EventArgs) Handles BackgroundColorToolStripButton.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap IsNot Nothing Then
                Using colorDialog As EvvezoExtendedColorDialog = New EvvezoExtendedColorDialog
                    'SelectedColor must be already set since the custom colors list is only available after being set once.
                    colorDialog.SelectedColor = ActiveMap.EntityRepresented.MapModel.MapBackColor
                    If colorDialog.ShowDialog(Me) = DialogResult.OK Then
                        ActiveMap.ParentModel.CreateUserEditUndoPoint(ActiveMap.EntityRepresented)
                        ActiveMap.EntityRepresented.MapModel.MapBackColor = colorDialog.SelectedColor
                    End If
                End Using
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The menu states are recomputed each time the drop-down opens. Remove and Lock are enabled
    ''' only when an image is set, and Lock is forced unchecked when there is no image.
    ''' </summary>
    Private Sub BackgroundImageToolStripDropDownButton_DropDownOpening(sender As Object, e As EventArgs) Handles BackgroundImageToolStripDropDownButton.DropDownOpening
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap IsNot Nothing Then
                Dim isBackgroundImageSet As Boolean = ActiveMap.EntityRepresented.MapModel.MapBackGroundImage IsNot Nothing
                RemoveBackgroundToolStripMenuItem.Enabled = isBackgroundImageSet
                LockBackgroundImageToolStripMenuItem.Enabled = isBackgroundImageSet
                If isBackgroundImageSet Then
                    LockBackgroundImageToolStripMenuItem.Checked = ActiveMap.mapGUI.IsBackgroundImageLocked
                Else
                    LockBackgroundImageToolStripMenuItem.Checked = False
                End If
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The null-conditional chain yields Nothing when there is no active map or no parent model. In
    ''' that case the user is told to save to a database first.
    ''' </summary>
    Private Sub SelectImageFromDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectImageFromDatabaseToolStripMenuItem.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap?.ParentModel?.IsOpen IsNot Nothing Then
                Dim imageAddress As String = ShowOpenDBItemDialog(ActiveMap.EntityRepresented.ParentModel.Database, FUTUREDatabase.RecentFolderTypes.OpenImage, EvvezoBrowser.TypesToOpen.Images, "", "", False)
                ' A blank address means the dialog closed without a choice, and the map is left
                ' untouched.
                If Not String.IsNullOrWhiteSpace(imageAddress) Then
                    Dim backgroundImageSelected As DatabaseImage = ActiveMap.EntityRepresented.ParentModel.Database.DatabaseImageFromLongName(imageAddress, True)
                    ActiveMap.ParentModel.CreateUserEditUndoPoint(ActiveMap.EntityRepresented)
                    ' The map model stores only a Guid reference built from the database image's
                    ' ID, not the image itself.
                    ActiveMap.EntityRepresented.MapModel.BackgroundImageGuid = New Guid(backgroundImageSelected.ID)
                End If
            Else
                EvvezoTaskDialog.ShowInformationMessage(Me, "The active model must be saved to a database first.",
                                                     "")
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The LoadImage dialog is given the model's database. On OK, the ImageGUID it reports becomes
    ''' the background reference, after an undo point.
    ''' </summary>
    Private Sub SelectImageFromFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectImageFromFileToolStripMenuItem.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap?.ParentModel?.IsOpen IsNot Nothing Then
                Using ImportImageInstance As New LoadImage(ActiveMap.ParentModel.Database)
                    If ImportImageInstance.ShowDialog(Me) = DialogResult.OK Then
                        ActiveMap.ParentModel.CreateUserEditUndoPoint(ActiveMap.EntityRepresented)
                        ActiveMap.EntityRepresented.MapModel.BackgroundImageGuid = ImportImageInstance.ImageGUID
                    End If
                End Using
            Else
                EvvezoTaskDialog.ShowInformationMessage(Me, "The active model must be saved to a database first.",
                                                     "")
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Writing Guid.Empty clears the background reference. The undo point is taken first so the
    ''' removal can be undone.
    ''' </summary>
    Private Sub RemoveBackgroundToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveBackgroundToolStripMenuItem.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap IsNot Nothing Then
                ActiveMap.ParentModel.CreateUserEditUndoPoint(ActiveMap.EntityRepresented)
                ActiveMap.EntityRepresented.MapModel.BackgroundImageGuid = Guid.Empty
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The lock state lives on the map GUI rather than the map model, so no undo point is created
    ''' for it.
    ''' </summary>
    Private Sub LockBackgroundImageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LockBackgroundImageToolStripMenuItem.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap IsNot Nothing Then
                Dim lockBackgroundImage As Boolean = LockBackgroundImageToolStripMenuItem.Checked
                'ctrl+click in menu causes menu to close but not to uncheck it.
                'If it is checked and we clicked on it then uncheck it.
                If ActiveMap.mapGUI.IsBackgroundImageLocked <> lockBackgroundImage Then
                    ActiveMap.mapGUI.IsBackgroundImageLocked = lockBackgroundImage
                End If
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DiagramItemShapeToolStripButton_Click(sender As Object, e As EventArgs) Handles DiagramItemShapeToolStripButton.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            ' The shape change applies to the map's selected items, as decided by the map GUI.
            If ActiveMap IsNot Nothing Then ActiveMap.mapGUI.GUIUpdateSelectedItemsShape()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DiagramItemFillColorToolStripButton_Click(sender As Object, e As EventArgs) Handles DiagramItemFillColorToolStripButton.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            ' The fill color change likewise applies to the selected items through the map GUI.
            If ActiveMap IsNot Nothing Then ActiveMap.mapGUI.GUIUpdateSelectedItemsFillColor()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub RotateToolStripButton_Click(sender As Object, e As EventArgs) Handles _
        RotateLeftToolStripButton.Click,
        RotateRightToolStripButton.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()
            If ActiveMap IsNot Nothing Then
                ' One handler serves both buttons. Right passes positive 90 and left passes
                ' negative 90.
                If sender Is RotateRightToolStripButton Then
                    ActiveMap.mapGUI.RotateSelectedItems(90)
                Else
                    ActiveMap.mapGUI.RotateSelectedItems(-90)
                End If
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Exposes m_defaultMapAlignment, which in this file is replaced only by the alignment dialog's
    ''' set-as-default path.
    ''' </summary>
    Friend ReadOnly Property DefaultMapAlignmentSettings As MapAlignmentSettings
        Get
            Return m_defaultMapAlignment
        End Get
    End Property


    ''' <summary>
    ''' Walks every registered model GUI and each of its views. Non-map views are skipped, and the
    ''' same settings object is applied to every map GUI found.
    ''' </summary>
    Private Sub ApplyAlignmentSettingsToAllOpenMaps(ByVal settingsToApply As MapAlignmentSettings)
        For Each openModelGUI As ModelMainGUIControl In ModelAndGUIMap.Values
            'For each model GUI, apply settings to all open Map GUIs
            For Each modelView As ModelViewControl In openModelGUI.GetModelViews
                Dim mapGUI As IModelViewMap = TryCast(modelView, IModelViewMap)
                If mapGUI IsNot Nothing Then
                    settingsToApply.ApplyToMapGUI(mapGUI.mapGUI)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' The dialog receives currentMapAlignment, and that same object is applied after OK, so the
    ''' dialog's edits are made on it. With SetAsDefault, the object itself becomes the default and
    ''' is pushed to all open maps. UpdateMenuVisibility then resyncs the ribbon checkboxes.
    ''' </summary>
    Private Sub AlignmentToolStripEx_LauncherClick(sender As Object, e As EventArgs) Handles AlignmentToolStripEx.LauncherClick
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap IsNot Nothing Then
                Dim currentMapAlignment As New MapAlignmentSettings(ActiveMap.mapGUI)
                Using ex As MapDiagramControlsDialog = New MapDiagramControlsDialog(currentMapAlignment)
                    If ex.ShowDialog(Me) = DialogResult.OK Then
                        currentMapAlignment.ApplyToMapGUI(ActiveMap.mapGUI)
                        If ex.SetAsDefault Then
                            m_defaultMapAlignment = currentMapAlignment
                            ApplyAlignmentSettingsToAllOpenMaps(DefaultMapAlignmentSettings)
                        End If
                        UpdateMenuVisibility()
                    End If
                End Using
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The wait cursor covers the overlap removal. Finally restores the default cursor even when no
    ''' map exists or an exception is thrown.
    ''' </summary>
    Private Sub RemoveOverlapToolStripButton_Click(sender As Object, e As EventArgs) Handles RemoveOverlapToolStripButton.Click
        Try
            Dim ActiveMap As IModelViewMap

            ActiveMap = GetActiveMap()
            If ActiveMap IsNot Nothing Then
                Dim rMouse As Cursor = Cursors.WaitCursor
                Utilities.SetMicePointers(rMouse)
                ActiveMap.mapGUI.RemoveAllOverlaps()
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Dim rMouse As Cursor = Cursors.Default
            Utilities.SetMicePointers(rMouse)
        End Try
    End Sub

    Private Sub SnapToGridToolStripCheckBox_Click(sender As Object, e As EventArgs) Handles SnapToGridToolStripCheckBox.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            ' The map's grid alignment is written directly on DisplayedMap, without an undo point,
            ' and only when it differs from the checkbox.
            If ActiveMap IsNot Nothing AndAlso ActiveMap.mapGUI.DisplayedMap.AlignToGrid <> SnapToGridToolStripCheckBox.Checked Then
                'ctrl+click in menu causes menu to close but not to uncheck it.
                'If it is checked and we clicked on it then uncheck it.
                ActiveMap.mapGUI.DisplayedMap.AlignToGrid = SnapToGridToolStripCheckBox.Checked
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ShowGridlinesToolStripCheckBox_Click(sender As Object, e As EventArgs) Handles ShowGridlinesToolStripCheckBox.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            ' Gridline visibility follows the same compare-then-write pattern on DisplayedMap.
            If ActiveMap IsNot Nothing AndAlso ActiveMap.mapGUI.DisplayedMap.ShowGrid <> ShowGridlinesToolStripCheckBox.Checked Then
                'ctrl+click in menu causes menu to close but not to uncheck it.
                'If it is checked and we clicked on it then uncheck it.
                ActiveMap.mapGUI.DisplayedMap.ShowGrid = ShowGridlinesToolStripCheckBox.Checked
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub PreventOverlapToolStripCheckBox_Click(sender As Object, e As EventArgs) Handles PreventOverlapToolStripCheckBox.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            ' The overlap restriction is held on the map GUI rather than DisplayedMap.
            If ActiveMap IsNot Nothing AndAlso ActiveMap.mapGUI.IsNodeOverlapRestricted <> PreventOverlapToolStripCheckBox.Checked Then
                'ctrl+click in menu causes menu to close but not to uncheck it.
                'If it is checked and we clicked on it then uncheck it.
                ActiveMap.mapGUI.IsNodeOverlapRestricted = PreventOverlapToolStripCheckBox.Checked
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ExportMapToolStripButton_Click(sender As Object, e As EventArgs) Handles ExportMapToolStripButton.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap IsNot Nothing Then
                ' The map button passes False to ExportToImageFile.
                ActiveMap.mapGUI.ExportToImageFile(False)
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub ExportViewToolStripButton_Click(sender As Object, e As EventArgs) Handles ExportViewToolStripButton.Click
        Try
            Dim ActiveMap As IModelViewMap = GetActiveMap()

            If ActiveMap IsNot Nothing Then
                ' The view button passes True to ExportToImageFile; this argument is the only
                ' difference from the map export.
                ActiveMap.mapGUI.ExportToImageFile(True)
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the change log modally, and Using disposes the form once it closes.
    ''' </summary>
    Private Sub ShowChangeLog()
        Using changeLogDialog = New ChangeLogForm
            changeLogDialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub frmMainV2_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        'This is called every time the form is moved so make sure it is really a size change. 
        If MyBase.WindowState <> lastWindowState Then
            ' Recording the state in the lastWindowState field limits the refresh to one per
            ' minimize, maximize or restore transition.
            lastWindowState = MyBase.WindowState
            Me.Refresh()
        End If
    End Sub

    Private Sub DebugToggleToolStripButton_Click(sender As Object, e As EventArgs) Handles DebugToggleToolStripButton.Click

    End Sub

    ''' <summary>
    ''' Runs ApplyAutoLayout on the active map under a wait cursor, then restores the default
    ''' cursor.
    ''' </summary>
    Private Sub DebugButtonToolStripButton_Click(sender As Object, e As EventArgs) Handles DebugButtonToolStripButton.Click
        Try
            Dim activeMap As IModelViewMap = GetActiveMap()

            If activeMap IsNot Nothing Then
                Dim rMouse As Cursor = Cursors.WaitCursor
                Utilities.SetMicePointers(rMouse)
                activeMap.mapGUI.ApplyAutoLayout()
                rMouse = Cursors.Default
                Utilities.SetMicePointers(rMouse)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

#End Region
End Class
