' Keeps a most-recently-used list of paths for one of several list kinds, newest first and capped
' at MaxItemCount, and raises ListChanged after each add or remove. Setting ListID looks up that
' kind's file dialog filter and default extension once and stores them. LatestDirectory takes the
' folder of the newest item, or a stored settings directory when the list is empty. Set ListID
' before reading FileDialogFilter, FileExtension or LatestDirectory, since all three depend on it.
Imports System.IO
Imports VB = Microsoft.VisualBasic

Public Class MRU
   Public Const MRU_Databases               As String = "Databases"
   Public Const MRU_ModelsInDatabases      As String = "ModelsInDatabases"
   Public Const MRU_ExcelImport             As String = "ExcelImportFiles"
   Public Const MRU_ExcelExport             As String = "ExcelExportFiles"
   Public Const MRU_OFMFiles                As String = "OFMFiles"
   Public Const MRU_VFPFiles                As String = "VFPFiles"
   Public Const MRU_RSMFiles                As String = "RSMFiles"
   Public Const MRU_PHDWinFUTURESFiles      As String = "PHDWinFuturesFiles"
   Public Const MRU_PHDWinCSVFiles          As String = "PHDWinCSVFiles"
   Public Const MRU_XMLFiles                As String = "XMLFiles"
   Public Const MRU_ImageFiles              As String = "ImageFiles"
   Private m_ListID                         As String
   Private m_dialogFilter                   As String
   ''' <summary>
   ''' Starts empty, so FileExtension returns an empty string until ListID is set to a kind that has
   ''' a default.
   ''' </summary>
   Private m_defaultExtension               As String = String.Empty
   ''' <summary>
   ''' A caller-set override that wins over the default whenever it is not blank.
   ''' </summary>
   Private m_userdefinedExtension           As String = String.Empty
   ''' <summary>
   ''' The IDs that IsIDNamedList accepts. ModelsInDatabases is listed here but has no case in any
   ''' of the three lookups, so its filter, default extension and fallback directory are all empty.
   ''' </summary>
   Private Shared NamedLists()              As String = { _
                                                          MRU_Databases, _
                                                          MRU_ModelsInDatabases, _
                                                          MRU_ExcelImport, _
                                                          MRU_ExcelExport, _
                                                          MRU_OFMFiles, _
                                                          MRU_VFPFiles, _
                                                          MRU_RSMFiles, _
                                                          MRU_PHDWinFUTURESFiles, _
                                                          MRU_PHDWinCSVFiles, _
                                                          MRU_XMLFiles, _
                                                          MRU_ImageFiles}

   ''' <summary>
   ''' Checked only when a new item is inserted, so lowering it does not trim a list that is already
   ''' longer.
   ''' </summary>
   Public Property MaxItemCount  As Integer= 10
   ''' <summary>
   ''' Index 0 is the newest entry. The list is publicly settable, so an assigned list is used as
   ''' given, including its length and any duplicates.
   ''' </summary>
   Public Property Items         As List(Of String) = new List(Of String)
   Public Event ListChanged(sender As Object)
   ''' <summary>
   ''' Overridable so a subclass can act before or instead of raising ListChanged.
   ''' </summary>
   Protected Overridable Sub OnListChanged()
      RaiseEvent ListChanged(Me)
   End Sub

   Public Property ListID As String
      Get
         Return m_ListID
      End Get
      Set
         ' m_ListID must be assigned first, because both lookups below read it back through the
         ' ListID getter. Example: setting "ExcelImportFiles" stores the Excel filter and ".xlsx".
         m_ListID = Value
         m_dialogFilter    = GetFileDialogFilters (ListID)
         m_defaultExtension= GetDefaultExtension  (ListID)
      End Set
   End Property

   Public ReadOnly Property LatestDirectory As String
      Get
         If Items.Count > 0 Then
            ' For example, "C:\data\wells.xlsx" gives "C:\data".
            Return System.IO.Path.GetDirectoryName(Items.First)
         Else
            ' An unset or unknown ID gives an empty string here.
            Return DEPRECATED_GetDirectoryRegistrySetting(ListID)
         End If
      End Get
   End Property

   Public Sub AddMostRecentItem(newItem As String)
      ' Contains uses default string equality, which is case-sensitive, so "A.txt" and "a.txt" are
      ' kept as separate entries.
      If Items.Contains(newItem) Then
         Items.Move(newItem, 0)
      Else
         Items.Insert(0, newItem)
         ' With MaxItemCount 10, adding an 11th item puts it at 0, so the count is 11 and
         ' RemoveAt(10) drops the oldest. Only one entry is removed per insert.
         If Items.Count > MaxItemCount Then
            Items.RemoveAt(MaxItemCount)
         End If
      End If
      ' Raised on every call, even when the item was already first.
      OnListChanged()
   End Sub

   Public Sub RemoveItem(itemToRemove As String)
      ' Removes only the first matching entry. The event still fires when nothing matched.
      Items.Remove(itemToRemove)
      OnListChanged
   End Sub

   Public ReadOnly Property IsNamedList As Boolean
      Get
         Return IsIDNamedList(ListID)
      End Get
   End Property

   Public Shared Function IsIDNamedList(IDToLookup As String) As Boolean
      ' Null, empty or whitespace IDs are never named lists.
      If String.IsNullOrWhiteSpace(IDToLookup) Then
         Return False
      ElseIf NamedLists.Contains(IDToLookup) Then
         Return True
      Else
         Return False
      End If
   End Function

   ''' <summary>
   ''' Maps a list ID to its stored settings directory. Used only when the list has no items yet.
   ''' </summary>
   Private Shared Function DEPRECATED_GetDirectoryRegistrySetting(IDToLookup As String) As String
      Select Case IDToLookup
         Case MRU_Databases            : Return MyFutureUserSettings.FutureDatabaseDirectory
         Case MRU_ExcelImport          : Return MyFutureUserSettings.ExcelDirectory
         Case MRU_ExcelExport          : Return FutureApp.ExportDirectory
         Case MRU_OFMFiles             : Return MyFutureUserSettings.OFMDirectory
         Case MRU_VFPFiles             : Return MyFutureUserSettings.VFPDirectory
         Case MRU_RSMFiles             : Return MyFutureUserSettings.RSM_FileOpenDirectory
         Case MRU_PHDWinFUTURESFiles   : Return MyFutureUserSettings.PHDWinFutureDirectory
         Case MRU_PHDWinCSVFiles       : Return MyFutureUserSettings.PHDWinCsvDirectory
         Case MRU_XMLFiles             : Return MyFutureUserSettings.SelectionXmlDirectory
         Case MRU_ImageFiles           : Return MyFutureUserSettings.ImageDirectory
         Case Else                     : Return String.Empty
      End Select
   End Function

   Public ReadOnly Property FileDialogFilter As String
      Get
         Return m_dialogFilter
      End Get
   End Property

   Public Property FileExtension As String
      Get
         ' A blank or whitespace override falls back to the default, so setting Nothing or ""
         ' clears the override.
         If String.IsNullOrWhiteSpace(m_userdefinedExtension) Then
            Return m_defaultExtension
         Else
            Return m_userdefinedExtension
         End If
      End Get
      Set
         m_userdefinedExtension = Value
      End Set
   End Property

   ''' <summary>
   ''' Each filter is made of description|pattern pairs joined by "|", the form .NET file dialogs
   ''' take. The first pair is the one a dialog shows by default, so OFMFiles opens on "All files".
   ''' </summary>
   Private Shared Function GetFileDialogFilters(IDToLookup As String) As String
      Select Case IDToLookup
         Case MRU_Databases, MRU_PHDWinFUTURESFiles   : Return "FUTURES files (*.ftrs, *.ftrl, *.ftrx))|*.ftr*|" +
                                                     "ODBC data source name files (*.dsn)|*.dsn*|" +
                                                     "Universal data link files (*.udl)|*.udl*|" +
                                                     "All files (*.*)|*.*"
         Case MRU_ExcelImport, MRU_ExcelExport : Return "MS Excel Files (*.xls*)|*.xls*|All files (*.*)|*.*"
         Case MRU_OFMFiles                   : Return "All files (*.*)|*.*|" +
                                                     "SqlServer or Oracle database (*.ftrl)|*.ftrl|" +
                                                     "ODBC data source name files (*.dsn)|*.dsn*|" +
                                                     "Universal data link files (*.udl)|*.udl*"
         Case MRU_VFPFiles                   : Return "All files (*.*)|*.*"
         Case MRU_RSMFiles                   : Return "RSM files (*.rsm)|*.rsm*|Text files (*.txt)|*.txt*|All files (*.*)|*.*"
         Case MRU_PHDWinCSVFiles             : Return "FUTURES CSV files (*.fut)|*.fut*|CSV files (*.csv)|*.csv*|Text files (*.txt)|*.txt*|All files (*.*)|*.*"
         Case MRU_XMLFiles                   : Return "XML files (*.xml)|*.xml*|Text files (*.txt)|*.txt*|All files (*.*)|*.*"
         Case MRU_ImageFiles                 : Return "Image Files(*.BMP;*.JPG;*.GIF;*.PNG;*.TIF)|*.BMP;*.JPG;*.GIF;*.JPEG;*.PNG;*.TIF|All files (*.*)|*.*"
         Case Else                           : Return String.Empty
      End Select
   End Function

   ''' <summary>
   ''' Extensions include the leading dot. OFMFiles, VFPFiles and ModelsInDatabases have no case
   ''' here, so they get an empty default.
   ''' </summary>
   Private Shared Function GetDefaultExtension(IDToLookup As String) As String
      Select Case IDToLookup
         Case MRU_Databases, MRU_PHDWinFUTURESFiles   : Return ".ftrl"
         Case MRU_ExcelImport, MRU_ExcelExport : Return ".xlsx"
         Case MRU_RSMFiles                   : Return ".rsm"
         Case MRU_PHDWinCSVFiles             : Return ".csv"
         Case MRU_XMLFiles                   : Return ".xml"
         Case MRU_ImageFiles                 : Return ".png"
         Case Else                           : Return String.Empty
      End Select
   End Function

End Class
