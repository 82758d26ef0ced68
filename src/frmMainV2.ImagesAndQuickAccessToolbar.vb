' Assigns images from FuturesImageListAdv to the main form's tabs, buttons and ribbon tool strip
' items, swaps the oil-coloured images when the user's colour setting changes, and saves and
' restores the Quick Access Toolbar layout as XML in the user's application data folder. Ribbon
' and toolbar items get a copy of each image drawn on QATBackColor through SetToolStripItemImage
' and AddBackgroundToImage, while the main tabs and big buttons take the list images unchanged.
' Two properties map stored setting strings to startup enums and back, and a few handlers open
' modal dialogs or close the form from the backstage. Replacing images in the shared list must
' happen before any control re-reads them.
Imports System.IO
Imports FutureUtilities
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports System.Runtime.InteropServices
Imports Syncfusion.Runtime.Serialization
Imports System.Linq
Imports System.Collections.Concurrent
Imports Syncfusion.XlsIO
Imports Syncfusion.XlsIORenderer
Imports MathNet.Numerics.Distributions
Imports Devart.Data.Oracle
Imports SpreadsheetGear.Shapes
Imports FUTURE.RibbonControlAdvInfo
Imports FUTURE.clsButtonItemAndDropDown
Imports Syncfusion.Windows.Forms.ShortcutsManager
Imports Syncfusion.WinForms.Input
Imports System.ComponentModel.DataAnnotations
Imports FUTURE.clsProductionProfileAndFP
Imports FUTURE.clsBackgroundTaskWithProgress
Imports System.ComponentModel
Imports System.Net.Mail

Partial Public Class frmMainV2
    Inherits Syncfusion.Windows.Forms.Tools.RibbonForm


#Region "Ribbon Image Helper Functions and Sub"

    ''' <summary>
    ''' Replaces three keyed images in the shared image list with red or green variants. Any
    ''' OilPlotColour value other than "Red", including empty, selects green. The keys stay the
    ''' same, so later GetFuturesImage calls return the new images.
    ''' </summary>
    Friend Sub UpdateFuturesImagesWithOilColor()
        If MyFutureUserSettings.OilPlotColour = "Red" Then
            With FuturesImageListAdv
                .ReplaceImage("models_tab", My.Resources.futuresModel_OilRed)
                .ReplaceImage("reservoirs", My.Resources.Reservoir_oilRed)
                .ReplaceImage("networkgasinjection", My.Resources.NetworkGasInjection_OilRed)
            End With
        Else
            With FuturesImageListAdv
                .ReplaceImage("models_tab", My.Resources.futuresModel_OilGreen)
                .ReplaceImage("reservoirs", My.Resources.Reservoir_oilGreen)
                .ReplaceImage("networkgasinjection", My.Resources.NetworkGasInjection_OilGreen)
            End With
        End If
        ' Re-read only after the replacements above, otherwise the tab would keep showing the
        ' previous colour.
        ModelsTabPageAdv.Image = GetFuturesImage("models_tab")
        ' Each open model's GUI control refreshes its own tab images, because those controls are
        ' not set by this form.
        For Each mon As ModelMainGUIControl In ModelAndGUIMap.Values
            mon.RefreshTabImagesWithOilColor()
        Next
    End Sub

    Friend Function GetFuturesImage(keyString As String) As Image
        Return FuturesImageListAdv.GetImage(keyString)
    End Function

    ''' <summary>
    ''' Overload for ribbon items: the same list image, composited onto a solid background. A key
    ''' that yields Nothing gives Nothing back.
    ''' </summary>
    Friend Function GetFuturesImage(keyString As String, backColorToApply As Color) As Image
        Dim futuresImageWithoutBackColor As Image = FuturesImageListAdv.GetImage(keyString)
        Return AddBackgroundToImage(futuresImageWithoutBackColor, backColorToApply)
    End Function

    ''' <summary>
    ''' Builds a new bitmap of the same pixel size, fills it with the colour, then draws the
    ''' original at the top-left so transparent pixels show the background. The original image is
    ''' left unchanged and a fresh bitmap is returned on each call.
    ''' </summary>
    Private Function AddBackgroundToImage(img As Image, backColorToApply As Color) As Image
        If img Is Nothing Then
            Return Nothing
        End If
        Dim originalImage As Image = img
        Dim newImage As New Bitmap(originalImage.Width, originalImage.Height)
        ' Matching the DPI keeps DrawImage at Point.Empty from scaling the image. That overload
        ' draws at the image's physical size, so a 16x16 image at 96 DPI drawn onto a 72 DPI
        ' bitmap would come out larger and be clipped.
        newImage.SetResolution(originalImage.HorizontalResolution, originalImage.VerticalResolution)
        Using g As Graphics = Graphics.FromImage(newImage)
            g.Clear(backColorToApply)
            g.DrawImage(originalImage, Point.Empty)
        End Using
        Return newImage
    End Function

#End Region

#Region "Apply Images to Main Form Items"

    ''' <summary>
    ''' Main tabs and large buttons take the list images directly, with no background added, unlike
    ''' the tool strip items below.
    ''' </summary>
    Private Sub ApplyMainTabImages()
        DatabasesTabPageAdv.Image = GetFuturesImage("databases_tab")
        ModelsTabPageAdv.Image = GetFuturesImage("models_tab")
        ChartsTabPageAdv.Image = GetFuturesImage("charts_tab")
        ReportsTabPageAdv.Image = GetFuturesImage("reports_tab")

        NewFTRSButton.Image = GetFuturesImage("newftrs")
        OpenDatabaseButton.Image = GetFuturesImage("opendatabase")
        NewModelButton.Image = GetFuturesImage("newmodel")
        OpenModelButton.Image = GetFuturesImage("openmodel")
        OilReservesByWellButton.Image = GetFuturesImage("oilreport")
        GasReservesByWellButton.Image = GetFuturesImage("gasreport")
        ViewForecastButton.Image = GetFuturesImage("chart")
        ViewFPRChartButton.Image = GetFuturesImage("fprchart")
    End Sub

    ''' <summary>
    ''' Every ribbon, backstage and toolbar item set through here gets its own new bitmap on
    ''' QATBackColor, so the colour must be set before this runs.
    ''' </summary>
    Private Sub SetToolStripItemImage(toolStripItemToAddImageTo As ToolStripItem, imageKeyString As String)
        toolStripItemToAddImageTo.Image = GetFuturesImage(imageKeyString, QATBackColor)
    End Sub

    ''' <summary>
    ''' Grouped by ribbon tab. The same key can feed several items: "copy" is used by both the split
    ''' button and its menu item, and each gets a separate bitmap.
    ''' </summary>
    Private Sub ApplyRibbonImages()
        'File Tab Backstage
        SetToolStripItemImage(NewModelToolStripButton, "newmodel")
        SetToolStripItemImage(NewFTRLToolStripButton, "newftrl")
        SetToolStripItemImage(NewFTRSToolStripButton, "newftrs")
        SetToolStripItemImage(OpenModelToolStripDropDownButton, "openmodel")
        SetToolStripItemImage(OpenDatabaseToolStripDropDownButton, "opendatabase")
        SetToolStripItemImage(OpenPreviousVersionOfModelToolStripButton, "openprevious")
        SetToolStripItemImage(SaveWithCalcOnFileTabToolStripButton, "savewithcalculation")
        SetToolStripItemImage(QuickSaveToolStripButton, "quicksave")
        SetToolStripItemImage(SaveAsToolStripDropDownButton, "saveas")
        SetToolStripItemImage(CloseToolStripButton, "close")
        SetToolStripItemImage(SearchForModelToolStripButton, "search")
        SetToolStripItemImage(RefreshAllDBConnectionsToolStripButton, "refreshdatabases")
        SetToolStripItemImage(ModelApprovalsToolStripButton, "modelapproval")
        SetToolStripItemImage(UsersAndAdminsToolStripButton, "databaserole")
        SetToolStripItemImage(RemoveUserLockToolStripButton, "removelock")
        SetToolStripItemImage(ChangeModelPermissionsToolStripButton, "permissions")
        SetToolStripItemImage(ChangeDBItemNameToolStripButton, "rename")
        SetToolStripItemImage(ChangeSpectreGUIDToolStripButton, "renameguid")
        SetToolStripItemImage(RunMaintenanceNowToolStripButton, "maintenance")
        SetToolStripItemImage(ExitToolStripButton, "exit")
        'Quick Access Toolbar
        SetToolStripItemImage(UndoToolStripButton, "undo")
        SetToolStripItemImage(RedoToolStripButton, "redo")
        SetToolStripItemImage(UndoListToolStripButton, "undolist")
        SetToolStripItemImage(CutToolStripButton, "cut")
        SetToolStripItemImage(CopyToolStripSplitButton, "copy")
        SetToolStripItemImage(CopyToolStripMenuItem, "copy")
        SetToolStripItemImage(PasteToolStripSplitButton, "paste")
        SetToolStripItemImage(PasteToolStripMenuItem, "paste")
        SetToolStripItemImage(FormatPainterToolStripButton, "formatpainter")
        'Home tab ribbon
        SetToolStripItemImage(ModelSettingsToolStripButton, "settings")
        SetToolStripItemImage(PermissionsToolStripButton, "permissions")
        SetToolStripItemImage(ResetApprovalsToolStripButton, "reset")
        SetToolStripItemImage(DeleteEmptyEntitiesToolStripButton, "deleteempty")
        SetToolStripItemImage(SaveWithCalcOnHomeTabToolStripButton, "savewithcalculation")
        SetToolStripItemImage(DialogEditToolStripDropDownButton, "dialogedit")
        SetToolStripItemImage(TableEditToolStripDropDownButton, "tableedit")
        SetToolStripItemImage(AddNewToolStripDropDownButton, "add")
        SetToolStripItemImage(ForecastsToolStripButton, "forecasts")
        SetToolStripItemImage(StochasticToolStripButton, "stochastic")
        SetToolStripItemImage(DifferenceForecastToolStripButton, "difference")
        SetToolStripItemImage(SpreadsheetExportsToolStripButton, "spreadsheetexports")
        SetToolStripItemImage(ScenariosToolStripButton, "scenarios")
        SetToolStripItemImage(ReadScenarioSettingsToolStripButton, "copyscenarios")
        SetToolStripItemImage(ProjectsToolStripButton, "projects")
        SetToolStripItemImage(AssignToProjectToolStripButton, "assigntoproject")
        SetToolStripItemImage(BackgroundColorToolStripButton, "backgroundcolor")
        SetToolStripItemImage(BackgroundImageToolStripDropDownButton, "image")
        SetToolStripItemImage(DiagramItemFillColorToolStripButton, "fill")
        SetToolStripItemImage(DiagramItemShapeToolStripButton, "shape")
        SetToolStripItemImage(RotateLeftToolStripButton, "rotateleft")
        SetToolStripItemImage(RotateRightToolStripButton, "rotateright")
        SetToolStripItemImage(RemoveOverlapToolStripButton, "removeoverlap")
        SetToolStripItemImage(ReadNetworkLayoutToolStripButton, "networklayout")
        SetToolStripItemImage(ExportMapToolStripButton, "imageexport")
        SetToolStripItemImage(ExportViewToolStripButton, "imageexportcropped")
        'Reports Tab ribbon
        SetToolStripItemImage(OilReservesReportToolStripDropDownButton, "oilreport")
        SetToolStripItemImage(GasReservesReportToolStripDropDownButton, "gasreport")
        SetToolStripItemImage(ImpactOfActivityReportToolStripButton, "impactreport")
        SetToolStripItemImage(PaymentsReportToolStripButton, "paymentreport")
        SetToolStripItemImage(ViewProfilesChartToolStripButton, "chart")
        SetToolStripItemImage(ViewFPRChartToolStripButton, "fprchart")
        SetToolStripItemImage(ExportChartAsPictureToolStripButton, "exportpicture")
        SetToolStripItemImage(ExportProfilesToExcelToolStripButton, "exporttoexcel")
        SetToolStripItemImage(ExportPaymentProfilesToolStripButton, "paymentstoexcel")
        SetToolStripItemImage(ExportToReservesToolStripDropDownButton, "export")
        'Imports tab ribbon
        SetToolStripItemImage(WelltestFromExcelToolStripButton, "welltestfromexcel")
        SetToolStripItemImage(WellTestFromDatabaseToolStripButton, "welltestfromdb")
        SetToolStripItemImage(ProdDataFromExcelToolStripButton, "proddatafromexcel")
        SetToolStripItemImage(ProdDataFromDatabaseToolStripButton, "proddatafromdb")
        SetToolStripItemImage(ProdDataFromRSMToolStripButton, "proddatafromsimulation")
        SetToolStripItemImage(ImportPropertiesFromExcelToolStripButton, "importfromexcel")
        SetToolStripItemImage(CreateFromExcelToolStripDropDownButton, "createfromexcel")
        SetToolStripItemImage(ImportVFPTableToolStripButton, "vfptable")
        SetToolStripItemImage(ImportImageToolStripButton, "image")
        SetToolStripItemImage(ImportSpreadsheetToolStripButton, "spreadsheet")
        SetToolStripItemImage(AggregateProfilesToolStripButton, "aggregate")
        SetToolStripItemImage(UncompressProfileToolStripButton, "uncompress")
        'Utilities Tab ribbon
        SetToolStripItemImage(CompareModelsToolStripButton, "comparefiles")
        SetToolStripItemImage(CompareNamesToHistoricalToolStripButton, "comparenamehistorical")
        SetToolStripItemImage(CompareNamesInOpenModelsToolStripButton, "comparename")
        SetToolStripItemImage(OptionsToolStripButton, "options")
        SetToolStripItemImage(ViewSessionLogToolStripSplitButton, "log")
        SetToolStripItemImage(AnonymizeModelToolStripButton, "anonymize")
        SetToolStripItemImage(UpdateLicenseKeyToolStripButton, "key")
        'Help Tab ribbon
        SetToolStripItemImage(EvvezoHomePageToolStripButton, "evvezo")
        SetToolStripItemImage(CustomerSupportToolStripButton, "userfeedback")
        SetToolStripItemImage(ChatBotToolStripButton, "chatbot")
        SetToolStripItemImage(VideoTutorialsToolStripButton, "videohelp")
        SetToolStripItemImage(TechnicalReferenceToolStripButton, "technicalreference")
        SetToolStripItemImage(HelpContentsToolStripButton, "helpcontents")
        SetToolStripItemImage(HelpSearchToolStripButton, "helpsearch")
        SetToolStripItemImage(ReleaseNotesToolStripButton, "changelog")
        SetToolStripItemImage(HelpAboutToolStripButton, "future")
        SetToolStripItemImage(HelpCreditsToolStripButton, "helpcredit")
    End Sub

    ''' <summary>
    ''' The Exit backstage tab is detected by comparing tab text, so any tab with the same text
    ''' would also close the form.
    ''' </summary>
    Private Sub BackStage1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BackStage1.SelectedIndexChanged
        Try
            ' The backstage is hidden and returned to Home before Close, so if the close is
            ' cancelled the form is left on its normal view rather than on the Exit tab.
            If BackStage1.SelectedTab.Text = ExitBackStageTab.Text Then
                HideAndResetBackstage()
                Me.Close()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Setting SelectedTab raises SelectedIndexChanged again, but Home's text differs from Exit's,
    ''' so the handler does not close a second time.
    ''' </summary>
    Private Sub HideAndResetBackstage()
        BackStageView1.HideBackStage()
        BackStage1.SelectedTab = HomeBackStageTab
    End Sub

    ''' <summary>
    ''' Hides the backstage only when it is showing, so callers can use it whatever state the ribbon
    ''' is in.
    ''' </summary>
    Private Sub CloseBackStageIfOpen()
        If BackStageView1.IsVisible Then
            BackStageView1.HideBackStage()
        End If
    End Sub

#End Region

#Region "Most recent lists"

#End Region

#Region "Auto-save"
    ''' <summary>
    ''' The setting is stored as the enum name. Any unrecognised or empty string reads back as
    ''' WellApprovalManager. For example, setting Networks stores "Networks", which the getter maps
    ''' back to Networks.
    ''' </summary>
    Public Property RunStartUpItem As RunStartUpItems
        Get
            Select Case MyFutureUserSettings.RunStartUpItem
                Case "Reservoirs"
                    Return RunStartUpItems.Reservoirs
                Case "Networks"
                    Return RunStartUpItems.Networks
                Case "None"
                    Return RunStartUpItems.None
                Case Else
                    Return RunStartUpItems.WellApprovalManager
            End Select
        End Get
        Set(value As RunStartUpItems)
            ' ToString writes the member name, so the case strings in the getter must match the
            ' enum member names for a value to survive the round trip.
            MyFutureUserSettings.RunStartUpItem = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Works the same way as RunStartUpItem, with NewRun as the fallback for any unrecognised
    ''' stored string.
    ''' </summary>
    Public Property StartUpPreference As StartUpPreferences
        Get
            Select Case MyFutureUserSettings.MainFormStartUpPreference
                Case "MostRecentDatabase"
                    Return StartUpPreferences.MostRecentDatabase
                Case "MostRecentRun"
                    Return StartUpPreferences.MostRecentRun
                Case "EmptyMainForm"
                    Return StartUpPreferences.EmptyMainForm
                Case Else
                    Return StartUpPreferences.NewRun
            End Select
        End Get
        Set(value As StartUpPreferences)
            MyFutureUserSettings.MainFormStartUpPreference = value.ToString
        End Set
    End Property

#End Region

#Region "Quick Access Toolbar save and read"

    ''' <summary>
    ''' Always the current file path. Saving and deleting use this path, never the fallback below.
    ''' </summary>
    Private ReadOnly Property QATFileName As String
        Get
            Return My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "UserQAT.xml")
        End Get
    End Property

    ''' <summary>
    ''' Path given by GetCurrentOrPreviousFileInUserApplicationDataDirectory for the same file name.
    ''' It is used only when loading.
    ''' </summary>
    Private ReadOnly Property QATFileNameOrPrevious As String
        Get
            Return GetCurrentOrPreviousFileInUserApplicationDataDirectory("UserQAT.xml")
        End Get
    End Property

    ''' <summary>
    ''' Restores only Quick Access Toolbar items; ribbon tabs are left as designed. If no file is
    ''' found, the default toolbar is kept.
    ''' </summary>
    Private Sub LoadQuickAccessToolbar()
        Try
            Dim fileName As String = QATFileNameOrPrevious
            If My.Computer.FileSystem.FileExists(fileName) Then
                Dim appStateSerials As New AppStateSerializer(SerializeMode.XMLFile, fileName)
                Dim deserializationOptions As RibbonControlAdv.DeserializationOptions = New RibbonControlAdv.DeserializationOptions
                ' These flags mirror the ones in SaveQuickAccessToolbar, so only the toolbar part
                ' written there is read back.
                deserializationOptions.DeserializeTabItems = False
                deserializationOptions.DeserializeQATItems = True
                RibbonControlAdv1.LoadState(appStateSerials, deserializationOptions)
            End If
        Catch ex As Exception
            ' Any failure while reading is not reported to the user. Instead, the file at
            ' QATFileName is deleted so the default toolbar is used.
            DeleteQuickAccessToolbarUserSettings()
        End Try
    End Sub

    ''' <summary>
    ''' Checking that the file exists first avoids an exception when there is nothing to delete.
    ''' This call is also made from inside a Catch block.
    ''' </summary>
    Private Sub DeleteQuickAccessToolbarUserSettings()
        If My.Computer.FileSystem.FileExists(QATFileName) Then
            My.Computer.FileSystem.DeleteFile(QATFileName)
        End If
    End Sub

    ''' <summary>
    ''' Writes only the toolbar items to QATFileName. Failures are reported through ErrorsFromGUI.
    ''' </summary>
    Private Sub SaveQuickAccessToolbar()
        Try
            Dim appStateSerialits As New AppStateSerializer(SerializeMode.XMLFile, QATFileName)
            Dim serializationOptions As RibbonControlAdv.SerializationOptions = New RibbonControlAdv.SerializationOptions
            serializationOptions.SerializeTabItems = False
            serializationOptions.SerializeQATItems = True
            RibbonControlAdv1.SaveState(appStateSerialits, serializationOptions)
            ' SaveState only fills the serializer; PersistNow writes the collected state to the
            ' XML file.
            appStateSerialits.PersistNow()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region

#Region "Tools and Utils from main form (2)"

    ''' <summary>
    ''' What the permissions dialog edits depends on the active dock. On the models dock it is the
    ''' active model's run; on the databases dock it is the explorer's selected item, or the whole
    ''' database when nothing is selected. On any other dock, or with no model or explorer, the
    ''' dialog still opens without being initialised.
    ''' </summary>
    Private Sub ChangeModelPermissionsToolStripButton_Click(sender As Object, e As EventArgs) Handles ChangeModelPermissionsToolStripButton.Click
        Try
            Using permsForm As New frmPermissionsForDbRun
                If ActiveDock Is ModelsDockPage Then
                    ' The null-conditional call leaves run as Nothing when there is no active
                    ' model, so Initialize is skipped.
                    Dim run As DatabaseRun = GetActiveModel(False)?(False)
                    If run IsNot Nothing Then permsForm.Initialize(run)
                ElseIf ActiveDock Is DatabasesDockPage Then
                    Dim activeExplorer As Explorer = GetActiveDBExplorer()
                    If activeExplorer IsNot Nothing Then
                        If activeExplorer.SelectedDBItem IsNot Nothing Then
                            permsForm.Initialize(activeExplorer.SelectedDBItem)
                        Else
                            permsForm.Initialize(activeExplorer.Database)
                        End If
                    End If
                End If
                permsForm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub VOLTSToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VOLTSToolStripMenuItem.Click
        Try
            ' Shown modally and disposed by Using when it closes. Errors are reported rather than
            ' rethrown, like the other handlers here.
            Using eform As New ExportForVOLTS
                eform.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub CompareModelsToolStripButton_Click(sender As Object, e As EventArgs) Handles CompareModelsToolStripButton.Click
        Try
            ' Opened modally with this form as owner and disposed once the user closes it.
            Using compare As New CompareModelsForm
                compare.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region

End Class
