' Holds the user's preferences as public properties and persists them as a Unicode XML file
' through XmlSerializer. The constructor sets every default, so a freshly created instance and a
' file that lacks newer elements both end up with sensible values. ReadFromFile loads from the
' current file or the one that Utilities locates. If the file is missing or cannot be read, it
' falls back to a new default instance. Save always writes to the per-user application data path.
' Most-recently-used lists live in ListOfMRUs: GetMRU finds them, and CreateMRU creates them on
' demand, moving the older newline-separated strings across once.
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization

Imports System.IO
''' <summary>
''' Class holds basic user settings, making it easy to serialise property list for user settings
''' </summary>
''' <remarks></remarks>
Public Class FuturesUserSettings
    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor and runs it before filling in values from
    ''' the file. Any element absent from an older settings file therefore keeps the default
    ''' assigned here.
    ''' </summary>
    Public Sub New()
        ' Initialise string settings
        Me.MainFormStartUpPreference = "NewRun"
        Me.RunStartUpItem = "WellApprovalManager"
        ' Initialise bool settings
        Me.OpenRunMaximized = False
        Me.ShowWellApprovalManager = True
        Me.ShowReservoirs = True
        Me.ShowNetworks = True
        Me.ItalicizeInjectionWells = False
        Me.StrikeoutDisabledWells = False
        Me.ItalicizeInjectionNodes = False
        Me.StrikeoutDisabledNodes = False
        Me.HideWellApprovalsBottomPanel = False
        Me.HideNodeApprovalsBottomPanel = False
        Me.HideModificationsApprovalsBottomPanel = False
        Me.SafeStart = False
        ' Initialise size and location props
        Me.MainFormLeft = 50
        Me.MainFormTop = 50
        Me.MainFormWidth = 1100
        Me.MainFormHeight = 800
        ' Initialise colors and hence charts
        Me.OilPlotColour = "Green"
        Me.DisplayVoidageAndReplacmentInCharts = True
        Me.DisplayCapacitiesInOpDayChart = True
        Me.GasProducedOrTotal = "Total"
        Me.FileOpenDialogFilterIndex = 0
        Me.TChartPreferencesRef = -1400000.0#
        Me.AuthorisationCode = 0
        Me.KeepBSWfixedWhenAdjustingLiquidRate = True
        Me.KeepOilRateFixedWhenAdjustingBSW = False
        Me.KeepBSWfixedWhenAdjustingOilRate = True
        Me.ChangeScenarioEntityByClickingOnLine = True
        Me.SelectScenariosWhenEditingTableOfEntities = True
        ' This is 120000, stored as a plain integer. Whatever code uses it decides the unit.
        Me.StandardDatabaseTimeOut = 120000
        Me.AuthorisationFromDatabase = False
        Me.InputForDeclinesIsOnPlateauNotPredictionStart = False
        Me.MaxNumberOfCalculationThreads = 0
        Me.QueryNameForHistoricalData = "EVVEZOFUTUREDOWNLOAD"
        Me.QueryNameForWellTestData = "EVVEZOFUTUREWELLTESTDOWNLOAD"
        Me.ColorForWaterInjection = Color.Navy
        Me.AllowRateAndCutDeclinesToChangeEachOthersURs = True
        ' Written as a product, so the stored value is 60000.
        Me.DatabaseFolderRefreshInterval = 1000 * 60
        Me.UseOilCutInsteadOfWaterCutInDeclineChart = False
        Me.BackgroundSqlThreads_N_Start = 10
        Me.ShowRatesPerProdDayNotCalDay = False
        Me.DragAlsoLowerNodes = False ' Not Yet implemented
        Me.FprChart_ShowThp = False
        Me.NumberOfOtherDeclinesInChart = 10 ' This helps when seeting up a complex relationship
        ' Initialise MRU
        Me.MRUMaxEntries = 10
        Me.IsUsingCommunityLicence = False

        Me.LastStarted = #1/1/1900# ' Gives a DateTime which is early enough that it doe not activate time expiry of community licence
        Me.SkinThemeName = "FUTUREThemeWinForms"
        ' This records the version of the running executable each time defaults are built. A value
        ' read from file replaces it after deserialization.
        Me.LastStartedVersionString = My.Application.Info.Version.ToString

        ' MRU
        Me.ListOfMRUs = New List(Of MRU)
    End Sub


    Public Property MainFormStartUpPreference As String
    Public Property MostRecentDatabase As String
    Public Property MostRecentRun As String
    Public Property RunStartUpItem As String
    Public Property OpenRunMaximized As Boolean
    Public Property ShowWellApprovalManager As Boolean
    Public Property ShowReservoirs As Boolean
    Public Property ShowNetworks As Boolean
    Public Property ItalicizeInjectionWells As Boolean
    Public Property StrikeoutDisabledWells As Boolean
    Public Property ItalicizeInjectionNodes As Boolean
    Public Property StrikeoutDisabledNodes As Boolean
    Public Property HideWellApprovalsBottomPanel As Boolean
    Public Property HideNodeApprovalsBottomPanel As Boolean
    Public Property HideModificationsApprovalsBottomPanel As Boolean
    Public Property SafeStart As Boolean
    Public Property MainFormLeft As Integer
    Public Property MainFormTop As Integer
    Public Property MainFormWidth As Integer
    Public Property MainFormHeight As Integer

    Public Property OilPlotColour As String
    Public Property DisplayVoidageAndReplacmentInCharts As Boolean
    ''' <summary>
    ''' This is a public field rather than a property. XmlSerializer still writes and reads it,
    ''' because it serializes public fields as well.
    ''' </summary>
    Public DisplayCapacitiesInOpDayChart As Boolean
    Public Property GasProducedOrTotal As String

    Public Property UtilityDirectory As String
    Public Property ExportDirectory As String
    Public Property FutureDatabaseDirectory As String
    Public Property ExcelDirectory As String
    Public Property OFMDirectory As String
    Public Property VFPDirectory As String
    Public Property RSM_FileOpenDirectory As String
    Public Property FileOpenDialogFilterIndex As Integer
    Public Property TChartPreferencesRef As Double
    Public Property AuthorisationCode As Integer
    Public Property KeepBSWfixedWhenAdjustingLiquidRate As Boolean
    Public Property KeepOilRateFixedWhenAdjustingBSW As Boolean
    Public Property KeepBSWfixedWhenAdjustingOilRate As Boolean
    Public Property ChangeScenarioEntityByClickingOnLine As Boolean
    Public Property SelectScenariosWhenEditingTableOfEntities As Boolean

    Public Property JpegDeclineDirectory As String
    Public Property StandardDatabaseTimeOut As Integer

    Public Property AuthorisationFromDatabase As Boolean
    Public Property DatabaseForLicenseAuthorisation As String
    Public Property InputForDeclinesIsOnPlateauNotPredictionStart As Boolean
    Public Property MaxNumberOfCalculationThreads As Integer
    Public Property QueryNameForHistoricalData As String
    Public Property QueryNameForWellTestData As String
    Public Property DatabaseForLoadingHistoricalData As String
    Public Property DatabaseForLoadingWellTestData As String
    Public Property PHDWinCsvDirectory As String
    Public Property PHDWinFutureDirectory As String
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ColorForWaterInjection As Color
    ''' <summary>
    ''' Serializes the colour as text through ColorTranslator. Named colours such as the default
    ''' Color.Navy are written as their name ("Navy"), and others are written as "#RRGGBB". FromHtml
    ''' turns the text back into a colour on load.
    ''' </summary>
    Public Property ColorHtmlForWaterInjection As String
        Get
            Return ColorTranslator.ToHtml(Me.ColorForWaterInjection)
        End Get
        Set(value As String)
            Me.ColorForWaterInjection = ColorTranslator.FromHtml(value)
        End Set
    End Property

    Public Property AllowRateAndCutDeclinesToChangeEachOthersURs As Boolean
    Public Property DatabaseFolderRefreshInterval As Integer
    Public Property UseOilCutInsteadOfWaterCutInDeclineChart As Boolean ' This relates only to display purposes. Water cut is always stored
    Public Property BackgroundSqlThreads_N_Start As Integer ' Alter number for background Sql Uploads start
    Public Property ShowRatesPerProdDayNotCalDay As Boolean ' 25-08-2013 Allows alternative display of rates - per production day rather than calendar day
    Public Property DragAlsoLowerNodes As Boolean
    Public Property FprChart_ShowThp As Boolean
    Public Property SelectionXmlDirectory As String
    Public Property NumberOfOtherDeclinesInChart As Integer

    ''' <summary>
    ''' These hold entries separated by line feeds, from before ListOfMRUs existed. CreateMRU copies
    ''' them into the "Databases" or "ModelsInDatabases" list and then blanks them.
    ''' </summary>
    Public Property MRUDatabases As String ' Deprecated
    Public Property MRUFutureModels As String ' Deprecated
    Public Property MRUMaxEntries As Integer
    Public Property MyDateFormat As String
    Public Property MyTimeFormat As String

    Public Property IsUsingCommunityLicence As Boolean
    Public Property LastStarted As DateTime
    Public Property SkinThemeName As String
    Public Property MapAlignmentXML As String
    Public Property ImageDirectory As String
    Public Property LastStartedVersionString As String
    ''' <summary>Address (base URL) and key of the AI assistant service, and the model it uses; set in Options.</summary>
    Public Property AIServiceAddress As String = ""
    Public Property AIServiceKey As String = ""
    Public Property AIModel As String = "gpt-4o-mini"
    ''' <summary>
    ''' Always writes to NameOfSettingsFile, even when the settings were read from the file that
    ''' NameOfSettingsFileOrPrevious returned. It does not catch errors, so any IO or serialization
    ''' failure reaches the caller.
    ''' </summary>
    Friend Sub Save()
        Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(Me.GetType)
        ' Passing False for append overwrites the whole file. Unicode encoding matches what
        ' ReadFromFile expects.
        Using writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FuturesUserSettings.NameOfSettingsFile, False, System.Text.Encoding.Unicode)
            serializer.Serialize(writer, Me)
        End Using

    End Sub

    ''' <summary>
    ''' Reads from the path given by NameOfSettingsFileOrPrevious rather than from the file Save
    ''' writes.
    ''' </summary>
    Friend Shared Function ReadFromFile() As FuturesUserSettings
        Return FuturesUserSettings.ReadFromFile(NameOfSettingsFileOrPrevious)
    End Function

    ''' <summary>
    ''' Never returns Nothing. A missing file gives a default instance silently, while a read or
    ''' parse failure shows a message box first and then also returns defaults.
    ''' </summary>
    Friend Shared Function ReadFromFile(ByVal fileAddress As String) As FuturesUserSettings
        ' See if file exists
        Dim fused As FuturesUserSettings = Nothing
        Try
            If My.Computer.FileSystem.FileExists(fileAddress) Then
                ' Read settings from file (serialised)
                Dim deserializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(FuturesUserSettings))
                Using reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(fileAddress, System.Text.Encoding.Unicode)
                    fused = CType(deserializer.Deserialize(reader), FuturesUserSettings)
                End Using

            End If
        Catch ex As Exception
            ' Execution continues after the message, so a corrupt file does not stop start-up. The
            ' next Save then overwrites that file with the values in use.
            EvvezoTaskDialog.EvvezoMsgBox("Problem encountered when reading user settings from file. Details - " & ex.Message _
                                  & vbLf & vbLf & "Please contact Evvezo - tel +44 20 7946 0018 or email support@helpdesk.example. ", _
                              MsgBoxStyle.Exclamation, "Evvezo FUTURES")
        End Try
        If fused Is Nothing Then fused = New FuturesUserSettings
        Return fused
    End Function

    Friend Sub Upgrade()
        ' Allows some more recently introduced settings to have values which are more recently sensible (in future in case we change from the defaults set in New()
    End Sub

    ''' <summary>
    ''' Builds the path from the current user's application data folder plus the fixed name
    ''' "FuturesUserSettings.xml".
    ''' </summary>
    Private Shared ReadOnly Property NameOfSettingsFile As String
        Get
            Return My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "FuturesUserSettings.xml")
        End Get
    End Property

    ''' <summary>
    ''' Uses the same file name as NameOfSettingsFile, but lets Utilities choose the directory. Only
    ''' reading goes through this path.
    ''' </summary>
    Friend Shared ReadOnly Property NameOfSettingsFileOrPrevious As String
        Get
            Return Utilities.GetCurrentOrPreviousFileInUserApplicationDataDirectory("FuturesUserSettings.xml")
        End Get
    End Property
    ''' <summary>
    ''' Each entry is keyed by ListID. GetMRU adds an entry on first request, and the list is saved
    ''' and loaded with the other settings.
    ''' </summary>
    Public Property ListOfMRUs As List(Of MRU)
    ''' <summary>
    ''' Matching ignores case and uses ordinal comparison, so "databases" finds a list stored as
    ''' "Databases". The result is Nothing for a blank ID, and also when CreateMRU declines to
    ''' create one.
    ''' </summary>
    Public Function GetMRU(ByVal ListID As String) As MRU
        If String.IsNullOrWhiteSpace(ListID) Then Return Nothing
        For Each mru As MRU In Me.ListOfMRUs
            If String.Equals(ListID, mru.ListID, StringComparison.OrdinalIgnoreCase) Then Return mru
        Next
        Return Me.CreateMRU(ListID)
    End Function

    ''' <summary>
    ''' A list is created only when the ID is a named list, or when it resolves to a database
    ''' through FutureApp. Each new list takes its MaxItemCount from the current MRUMaxEntries.
    ''' </summary>
    Private Function CreateMRU(ByVal ListID As String) As MRU
        Dim flag As Boolean
        If MRU.IsIDNamedList(ListID) = True Then
            ' This is a named list, possibly containing files or items of dataset (or many other things)
            flag = True
        Else
            ' This is expected to be a database address -  should test whether db exists ...
            Dim db As FUTUREDatabase = Nothing
            ' A ConnectionFailsException is turned into "no database", and other exceptions
            ' propagate to the caller. When no list is created, nothing is added, so a later
            ' GetMRU for the same ID tries again.
            Try
                db = FutureApp.FutureDatabaseFromAddress(ListID)
            Catch ex As ConnectionFailsException
                db = Nothing
            End Try
            If db Is Nothing Then
                flag = False
            Else
                flag = True
            End If
        End If
        If flag = True Then
            Dim mru As New MRU With {.ListID = ListID, .MaxItemCount = Me.MRUMaxEntries}
            Me.ListOfMRUs.Add(mru)
            ' Check if mru.ListID = "Databases" and if so then see if there is an entry in the old Databases MRU
            If Not String.IsNullOrWhiteSpace(Me.MRUDatabases) AndAlso String.Equals(ListID, "Databases", StringComparison.OrdinalIgnoreCase) Then
                ' The old format separates entries with line feeds only. A stray carriage return
                ' before each line feed would stay at the end of an entry.
                Dim entries() As String = Me.MRUDatabases.Split(ChrW(10))
                ' Entries are added from the last one to the first. For "A", "B", "C" the calls
                ' are C, then B, then A, so the first stored entry is the one added last.
                For i As Integer = entries.GetUpperBound(0) To 0 Step -1
                    mru.AddMostRecentItem(entries(i))
                Next
                ' Blanking the old string means the migration runs only once. On the next Save the
                ' element holds an empty value.
                Me.MRUDatabases = String.Empty
            ElseIf Not String.IsNullOrWhiteSpace(Me.MRUFutureModels) AndAlso String.Equals(ListID, "ModelsInDatabases", StringComparison.OrdinalIgnoreCase) Then
                Dim entries() As String = Me.MRUFutureModels.Split(ChrW(10))
                For i As Integer = entries.GetUpperBound(0) To 0 Step -1
                    mru.AddMostRecentItem(entries(i))
                Next
                Me.MRUFutureModels = String.Empty
            End If
            Return mru
        Else
            ' Callers of GetMRU must handle Nothing when the ID is neither a named list nor a
            ' reachable database.
            Return Nothing
        End If
    End Function


End Class
