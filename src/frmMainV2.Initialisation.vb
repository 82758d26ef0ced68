Imports System.Globalization
Imports System.Threading

Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports FUTURE.frmModelPropertiesWEP
Imports FUTURE.frmLogin

Imports MindFusion.Common
Imports MindFusion.Common.WinForms
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.WinForms
Imports Syncfusion.XlsIO
Imports Devart.Data.SQLite

Partial Public Class frmMainV2
    Inherits Syncfusion.Windows.Forms.Tools.RibbonForm

#Region "Event definitions"

    ''' <summary>
    ''' Event that is trigerred when changes are made to a model. 
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Relevant information about the changed object is sent as parameters.
    ''' </remarks>
    Public Event ModelChanged(e As FutureEventArgs)

    ''' <summary>
    ''' A Visual Basic event can only be raised from inside its declaring class, so this lets other
    ''' code raise ModelChanged on this form.
    ''' </summary>
    Public Sub RaiseModelChanged(e As FutureEventArgs)
        RaiseEvent ModelChanged(e)
    End Sub

#End Region

#Region "Attributes"

    ''' <summary>
    ''' Set only when another session holds the startup mutex. The constructor then returns before
    ''' InitializeComponent, so this form has no controls and must not be shown or used.
    ''' </summary>
    Dim m_IsSecondSessionFromDoubleClicking As Boolean = False

#End Region

#Region "Constructors and Initialize"

    ''' <summary>
    ''' A constructor to launch the form 
    ''' </summary>
    ''' 
    Public Sub New()
        Try
            m_Initialising = True

            ' The name is shared across processes, so every session starting on this machine waits
            ' on the same mutex.
            Dim mutex As New Mutex(False, "FUTURESStartupMutex") 'Try to acquire the startup Mutex
            Dim abandonedMutexException As AbandonedMutexException
            Try
                ' A zero timeout makes WaitOne return at once instead of blocking. False means
                ' another session owns the mutex right now.
                If Not mutex.WaitOne(0, False) Then
                    ' Someone is already using FUTURES
                    m_IsSecondSessionFromDoubleClicking = True

                    ' m_Initialising stays True on this path and nothing after this line runs.
                    Exit Sub
                Else
                    'Slow down the starting of multiple instances from External programs for example.
                    Thread.Sleep(500)
                    ' The mutex is held only for the half-second pause, so this check catches
                    ' sessions started at nearly the same moment, not ones started later.
                    ' Closing the last handle frees the mutex on Windows; Mono keeps it owned until released.
                    mutex.ReleaseMutex()
                    mutex.Dispose()
                    mutex = Nothing
                End If
            Catch ex As AbandonedMutexException
                ' WaitOne throws this when a previous owner ended without releasing. This thread
                ' still gains ownership, so startup continues. The pause is skipped, and the
                ' mutex is released and closed here.
                abandonedMutexException = ex
                mutex.ReleaseMutex()
                mutex.Dispose()
                mutex = Nothing
            End Try

            InitializeComponent()

            ' Done right after the controls exist. ApplySkinTheme repeats it after the visual
            ' style is set.
            ApplyOSFont(Me)

            DebugToolStripEx.Visible = False

            ' Must be read before InitializeFormAndControls, because ApplySkinTheme writes
            ' SkinThemeName into these settings.
            MyFutureUserSettings = FuturesUserSettings.ReadFromFile

            InitializeFormAndControls()

            m_Initialising = False

            ' Fix up culture info so forms update maxlength of date fields to include century (for years)
            Dim currThread As Thread = System.Threading.Thread.CurrentThread
            Dim culture As CultureInfo

            ' Example: a pattern of "dd/MM/yy" becomes "dd/MM/yyyy". A pattern that already has
            ' "yyyy" is left unchanged.
            If Not currThread.CurrentCulture.DateTimeFormat.ShortDatePattern.Contains("yyyy") Then
                ' Clone gives a writable copy, since the current culture object may be read-only.
                ' Only the thread running this constructor gets the new culture.
                culture = CType(System.Threading.Thread.CurrentThread.CurrentCulture.Clone(), CultureInfo)
                culture.DateTimeFormat.ShortDatePattern = culture.DateTimeFormat.ShortDatePattern.Replace("yy", "yyyy")
                currThread.CurrentCulture = culture
            End If

            ' Diagram shape creation takes about half a second. To improve performance, they can be created in a
            ' lazy way, i.e. on demand. Since this takes a second of load time, we create them here so that
            ' the results can be used for diagram symbols in palettes

            DiagramUtilities.CreateFutureShapes()

            ' SQLite applies shared-cache mode to connections opened after it is enabled.
            SQLiteConnection.EnableSharedCache()

            DelegatetoUpdateStatusBarText = New SubWithStringParam(AddressOf UpdateStatusBarText_ThreadUnsafe)
            DelegatetoUpdateStatusStripProgressBar = New SubWithDoubleAndStringParam(AddressOf UpdateStatusStripProgressBar_ThreadUnsafe)

            ' Starts as an empty list rather than Nothing.
            EntitiesInClipboard = New List(Of EntityInModel)
            NodesMissingStepParentAfterPaste = New List(Of Node.StepParentMissingDuringPaste)
            PlannedChangesMissingNewParentOrStepAfterPaste = New List(Of PlannedChangeProperties.NewParentOrStepParentMissingDuringPaste)

            ' HTML Help only needs to be accessed once here
            ' to 'set up' help. Then give help provider
            ' to controls that need it
            HelpProvider1.HelpNamespace = (Application.StartupPath & "\HelpFiles\FUTUREHelp.chm")

            RefreshFormHeader(False)
        Catch Exp As Exception
            EvvezoTaskDialog.ShowErrorMessage(Exp)
            Environment.Exit(0) 'We need to close the program straightaway so errors don't keep popping up.
        End Try
    End Sub

#End Region

#Region "Form Control"

    Private Sub ApplySkinTheme()

        ' Always overwrites any saved theme name with this fixed one before it is applied.
        MyFutureUserSettings.SkinThemeName = "FUTUREThemeWinForms"
        SkinManager.ApplicationVisualTheme = MyFutureUserSettings.SkinThemeName
        SkinManager.SetVisualStyle(Me, MyFutureUserSettings.SkinThemeName)
        EnableAeroTheme = True
        ShowApplicationIcon = True
        With RibbonControlAdv1
            .MenuButtonEnabled = False 'Hides the Application Menu.
            .MenuButtonWidth = 1 'Set Application Menu to be as small as possible.
        End With

        ' Repeated after SetVisualStyle so the OS font is the last font applied.
        ApplyOSFont(Me)

    End Sub

    ''' <summary>
    ''' To set-up the form's settings and controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeFormAndControls()

        ApplySkinTheme()

        'To get tab text in the center of the object
        If True Then
            With MainTabControlAdv
                .ShowSeparator = True
                .TextAlignment = StringAlignment.Center
                .TextLineAlignment = StringAlignment.Center
                .DisableInactivePageImage = True
            End With
        End If

        'Set the Icon to FUTURES Icon (when the Diagram window etc are not Maximised)
        Me.Icon = My.Resources.Evvezo_Future

        'start icon stuff
        LoadFuturesImages()
        ApplyRibbonImages()
        ApplyMainTabImages()
        RibbonControlAdv1.SelectedTab = HomeToolStripTabItem

        'to keep track of the tabs and the matching docks.

        CreateTabsAndDocksMap()

        ' Relies on the map built just above. Every mapped dock hides the dotted caption lines.
        For Each dock As FutureGUIDock In m_TabsAndDocksMap.Values
            dock.DockingManager1.ThemeStyle.ShowCaptionDottedLines = False
        Next


        DisableCommandsNotImplemented()
    End Sub

    Private Sub DisableCommandsNotImplemented()
        TableEditCategorizationToolStripMenuItem.Enabled = False
        TableEditReportingGroupToolStripMenuItem.Enabled = False
        TableEditHCFieldToolStripMenuItem.Enabled = False
        TableEditRecurrentPaymentToolStripMenuItem.Enabled = False
        TableEditSpreadsheetCalculationToolStripMenuItem.Enabled = False

    End Sub

    Private Sub CreateTabsAndDocksMap()
        ' A fresh dictionary each call, so calling again does not hit duplicate-key errors from
        ' Add.
        m_TabsAndDocksMap = New Dictionary(Of TabPageAdv, FutureGUIDock)
        m_TabsAndDocksMap.Add(DatabasesTabPageAdv, DatabasesDockPage)
        m_TabsAndDocksMap.Add(ModelsTabPageAdv, ModelsDockPage)
        m_TabsAndDocksMap.Add(ChartsTabPageAdv, ChartsDockPage)
        m_TabsAndDocksMap.Add(ReportsTabPageAdv, ReportsDockPage)

    End Sub

    ''' <summary>
    ''' Returns Nothing for a tab page with no dock, such as any page other than the four mapped
    ''' ones. Throws if the map was never built or the key is Nothing.
    ''' </summary>
    Public Function GetDock(myTabPage As TabPageAdv) As FutureGUIDock
        Dim icontrol As FutureGUIDock = Nothing
        If m_TabsAndDocksMap.TryGetValue(myTabPage, icontrol) Then
            Return icontrol
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reverse lookup by reference identity with a linear scan, cheap for four entries. If two
    ''' pages shared one dock, the first one found would be returned. Returns Nothing when the dock
    ''' is not mapped.
    ''' </summary>
    Public Function GetTabPage(myDock As FutureGUIDock) As Syncfusion.Windows.Forms.Tools.TabPageAdv
        For Each kvp As KeyValuePair(Of TabPageAdv, FutureGUIDock) In m_TabsAndDocksMap
            If kvp.Value Is myDock Then
                Return kvp.Key
            End If
        Next
        Return Nothing
    End Function

    Private Sub LoadFuturesImages()

        ' Images are added with string keys so they can be looked up by name rather than by index.
        With FuturesImageListAdv.Images

            ' Tab-icons
            .Add("databases_tab", My.Resources.DatabaseAuditSpecification)
            .Add("models_tab", My.Resources.futuresModel_OilGreen)
            .Add("charts_tab", My.Resources.SplineChart)
            .Add("reports_tab", My.Resources.Report)

            'Databases
            .Add("approvals", My.Resources.ApprovalManager)
            .Add("worksequence", My.Resources.GanttChart)
            .Add("reservoirs", My.Resources.Reservoir_oilGreen)
            .Add("networkproduction", My.Resources.NetworkProduction)
            .Add("networkwaterinjection", My.Resources.NetworkWaterInjection)
            .Add("networkgasinjection", My.Resources.NetworkGasInjection_OilGreen)

            'Models
            .Add("newmodel", My.Resources.NewDocument)
            .Add("newftrl", My.Resources.new_ftrl_database)
            .Add("newftrs", My.Resources.new_ftrs_database)
            .Add("openmodel", My.Resources.OpenFile)
            .Add("opendatabase", My.Resources.OpenDatabase)
            .Add("openprevious", My.Resources.BrowsePrevious)
            .Add("quicksave", My.Resources.QuickSave2)
            .Add("saveas", My.Resources.SaveAs)
            .Add("info", My.Resources.StatusInformationOutline)
            .Add("close", My.Resources.Close)
            .Add("search", My.Resources.Search)
            .Add("refreshdatabases", My.Resources.UpdateDatabase)
            .Add("modelapproval", My.Resources.model_approval)
            .Add("databaserole", My.Resources.DatabaseRole)
            .Add("removelock", My.Resources.Unlock)
            .Add("rename", My.Resources.Rename)
            .Add("renameguid", My.Resources.RenameProperty)
            .Add("maintenance", My.Resources.DatabaseProperty)
            .Add("exit", My.Resources._Exit)
            .Add("undo", My.Resources.Undo)
            .Add("redo", My.Resources.Redo)
            .Add("undolist", My.Resources.UndoCheckBoxList)
            .Add("cut", My.Resources.Cut)
            .Add("copy", My.Resources.Copy)
            .Add("paste", My.Resources.Paste)
            .Add("formatpainter", My.Resources.Brush)
            .Add("settings", My.Resources.Settings)
            .Add("permissions", My.Resources.Permission)
            .Add("reset", My.Resources.Refresh)
            .Add("deleteempty", My.Resources.DeleteGroup)
            .Add("savewithcalculation", My.Resources.SaveWithForecast)

            .Add("dialogedit", My.Resources.EditWindow)
            .Add("tableedit", My.Resources.EditTable)
            .Add("add", My.Resources.Add)

            .Add("forecasts", My.Resources.forecast)
            .Add("stochastic", My.Resources.histogram)
            .Add("difference", My.Resources.difference)
            .Add("spreadsheetexports", My.Resources.TableToExcel)
            .Add("scenarios", My.Resources.scenarios)
            .Add("copyscenarios", My.Resources.CopyItem)
            .Add("projects", My.Resources.projects)
            .Add("assigntoproject", My.Resources.AssignToProject)

            'Diagram
            .Add("backgroundcolor", My.Resources.BackgroundColor)
            .Add("image", My.Resources.Image)
            .Add("shape", My.Resources.Shape)
            .Add("fill", My.Resources.Fill)
            .Add("rotateleft", My.Resources.RotateLeft)
            .Add("rotateright", My.Resources.RotateRight)
            .Add("removeoverlap", My.Resources.RemoveOverlap)
            .Add("networklayout", My.Resources.ImageMap)
            .Add("imageexport", My.Resources.ImageExport)
            .Add("imageexportcropped", My.Resources.ImageExportCropped)

            ' Reports
            .Add("oilreport", My.Resources.ReportOil)
            .Add("gasreport", My.Resources.ReportGas)
            .Add("impactreport", My.Resources.ReportImpact)
            .Add("paymentreport", My.Resources.ReportPayments)

            .Add("chart", My.Resources.SplineChart)
            .Add("fprchart", My.Resources.fpr_chart)
            .Add("exportpicture", My.Resources.ImageGroup)
            .Add("exporttoexcel", My.Resources.OfficeExcel2013Destination)
            .Add("paymentstoexcel", My.Resources.paymentToExcel)

            .Add("export", My.Resources.Data_Export)

            'Tables
            .Add("welltestfromexcel", My.Resources.welltestfromExcel)
            .Add("welltestfromdb", My.Resources.welltestfromDB)
            .Add("proddatafromexcel", My.Resources.proddatafromExcel)
            .Add("proddatafromdb", My.Resources.proddatafromDB)
            .Add("proddatafromsimulation", My.Resources.proddatafromsimulation)
            .Add("importfromexcel", My.Resources.OfficeExcel2013Source)
            .Add("createfromexcel", My.Resources.createFromExcel)
            .Add("vfptable", My.Resources.vfp_table)
            .Add("spreadsheet", My.Resources.OfficeExcel2013)

            'Aggregate
            .Add("aggregate", My.Resources.Aggregate)
            .Add("uncompress", My.Resources.Expansion___01)
            .Add("comparefiles", My.Resources.CompareFiles)
            .Add("comparenamehistorical", My.Resources.comparehistorical)
            .Add("comparename", My.Resources.comparename)

            'Tools
            .Add("log", My.Resources.Log)
            .Add("options", My.Resources.Settings___06)
            .Add("anonymize", My.Resources.anonymizemodel)
            .Add("key", My.Resources.Key)
            .Add("evvezo", My.Resources.Evvezo_Logo)

            'User Feedback and Help
            .Add("userfeedback", My.Resources.UserFeedback)

            .Add("videohelp", My.Resources.Movie_Help_WF)
            .Add("technicalreference", My.Resources.Book_Close_WF)
            .Add("chatbot", My.Resources.chatbot)

            .Add("helpcontents", My.Resources.HelpTableOfContents)
            .Add("helpsearch", My.Resources.Search_help)
            .Add("changelog", My.Resources.ChangeLog)
            .Add("future", My.Resources.Future_Logo)
            .Add("helpcredit", My.Resources.Team_01_WF)


            'future
            .Add("delete", My.Resources.Delete)
            .Add("new", My.Resources._New)
            .Add("folderopen", My.Resources.FolderOpened)
            .Add("folderclosed", My.Resources.FolderClosed)
            .Add("database", My.Resources.Database)
            .Add("backwards", My.Resources.Backwards)
            .Add("forwards", My.Resources.Forwards)
            .Add("iconview", My.Resources.IconView)
            .Add("showorhide", My.Resources.HideMember)

        End With

        ' Runs after every Add, so it sees the complete list.
        UpdateFuturesImagesWithOilColor()

    End Sub

#End Region

End Class
