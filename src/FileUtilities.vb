Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' Shared dialog and XML helpers. Every dialog is shown with fMainForm as owner, so it stays modal
''' to the main window.
''' </summary>
Module FileUtilities

    ''' <summary>
    ''' Shows OpenFileDialog, with given Titles filename and specified MRU.
    ''' </summary>
    ''' <param name="dialogTitle"></param>
    ''' <param name="initialValue">Initial file name shown</param>
    ''' <param name="associatedMRU">
    ''' MRU used to determine directory where dialog opens and files filtered by file-type
    ''' </param>
    ''' <param name="checkIfFileIsOpen">
    ''' If true, open file will fail if the file specified is already open, ie not allowing apps  to open and write to same file at the same time
    ''' </param>
    ''' <returns>Empty string if cancel clicked, else selected filename</returns>
    ''' <remarks></remarks>
    Public Function ShowOpenFileDialog(Optional ByVal dialogTitle As String = "Open", Optional ByVal initialValue As String = "",
        Optional associatedMRU As MRU = Nothing, Optional ByVal checkIfFileIsOpen As Boolean = True) As String
        Using openFileDialogue As New OpenFileDialog
            With openFileDialogue
                .Title = dialogTitle
                'Default for open file dialog is to check if file is open/locked, but ...
                'that means an external Excel file can't be used in e.g. a Report Specifier while ...
                'the Report Specifier is open in FUTURE.  Over-write by putting False on OFLV usage
                .ValidateNames = checkIfFileIsOpen
                If String.IsNullOrWhiteSpace(initialValue) = False Then
                    'If the full path is longer than 260 characters, putting it into .FileName
                    'throws an exception.  Get round that limitation by putting the directory into .InitialDirectory
                    .FileName = System.IO.Path.GetFileName(initialValue)
                    ' A bare file name gives an empty directory here, and the dialog then opens in
                    ' its own default folder.
                    .InitialDirectory = IO.Path.GetDirectoryName(initialValue)
                End If
                ' An initialValue always wins over the MRU's latest directory, but the MRU filter
                ' is still applied.
                If associatedMRU IsNot Nothing Then
                    'Have specified initial directory only if no initialValue provided
                    If String.IsNullOrWhiteSpace(initialValue) = True Then
                        .InitialDirectory = associatedMRU.LatestDirectory
                    End If
                    ' Without an MRU no filter is set and all files are listed.
                    .Filter = associatedMRU.FileDialogFilter
                End If
            End With
            ' Anything but OK, Cancel included, returns an empty string, so callers test for empty
            ' rather than catch an exception.
            If openFileDialogue.ShowDialog(fMainForm) = DialogResult.OK Then
                ShowOpenFileDialog = openFileDialogue.FileName
            Else
                ShowOpenFileDialog = String.Empty
            End If
        End Using
    End Function

    ''' <summary>
    ''' Ask user to specify path and file for saving (and if it exists, over-write)
    ''' </summary>
    ''' <param name="dialogTitle"></param>
    ''' <param name="initialValue">Default name of file in dialog</param>
    ''' <param name="associatedMRU">Used to specify file type and initial directory in dialog</param>
    ''' <returns>
    ''' Empty string if dialog is cancelled, else returns fully-qualified file name
    ''' </returns>
    ''' <remarks></remarks>
    Public Function ShowSaveFileDialog(Optional ByVal dialogTitle As String = "Save As", Optional ByVal initialValue As String = "",
        Optional associatedMRU As MRU = Nothing, Optional ByVal promptForOverwrite As Boolean = True) As String
        Using saveFileDialogue As New SaveFileDialog
            With saveFileDialogue
                .Title = dialogTitle
                ' When False, picking an existing file returns it with no confirmation, and
                ' whatever the caller writes replaces it.
                .OverwritePrompt = promptForOverwrite
                ' A name typed without an extension gets DefaultExt appended. With no MRU,
                ' DefaultExt and the filter stay unset and the name comes back as typed.
                .AddExtension = True
                If String.IsNullOrWhiteSpace(initialValue) = False Then
                    .FileName = System.IO.Path.GetFileName(initialValue)
                    .InitialDirectory = IO.Path.GetDirectoryName(initialValue)
                End If
                If associatedMRU IsNot Nothing Then
                    'Have specified initial directory only if no initialValue provided
                    If String.IsNullOrWhiteSpace(initialValue) = True Then
                        .InitialDirectory = associatedMRU.LatestDirectory
                    End If
                    .Filter = associatedMRU.FileDialogFilter
                    .DefaultExt = associatedMRU.FileExtension
                End If
            End With
            If saveFileDialogue.ShowDialog(fMainForm) = DialogResult.OK Then
                ShowSaveFileDialog = saveFileDialogue.FileName
            Else
                ShowSaveFileDialog = String.Empty
            End If
        End Using
    End Function

    ''' <summary>
    ''' Ask user to open db item in specified folder (maybe with restricted type) and returns items address if one is selected
    ''' </summary>
    ''' <param name="sourceDB">Source DB</param>
    ''' <param name="recentFolderType">Type of folder with source DB to start dialog</param>
    ''' <param name="dialogTitle">Title to be shown in dialog</param>
    ''' <returns>Empty string if dialog is cancelled, else returns fully-qualified item address</returns>
    ''' <remarks>Does not work with temporary DBs</remarks>
    Public Function ShowOpenDBItemDialog(sourceDB As FUTUREDatabase, recentFolderType As FUTUREDatabase.RecentFolderTypes,
                                         Optional dbItemFilter As EvvezoBrowser.TypesToOpen = EvvezoBrowser.TypesToOpen.All,
                                         Optional ByVal dialogTitle As String = "",
                                         Optional ByVal initialValue As String = "", Optional ShowBackupFolder As Boolean = False) As String
        ' Checked before the title is built, since the default title reads sourceDB.Address.
        If sourceDB Is Nothing Then Throw New FUTUREException("Database not specified")
        If String.IsNullOrWhiteSpace(dialogTitle) Then dialogTitle = String.Format("Select item in {0}", sourceDB.Address)

        Using oRE As New OpenRunExplorer(sourceDB.Address, recentFolderType, dbItemFilter, ShowBackupFolder)
            With oRE
                .DialogTitle = dialogTitle
                .OpenRunEvvezoBrowser.SortListView(-1, SortOrder.Descending)
                If .ShowDialog(fMainForm) = DialogResult.OK Then
                    ' OK with nothing selected still returns an empty string, the same as Cancel.
                    If .OpenRunEvvezoBrowser.SelectedDatabaseItem IsNot Nothing Then
                        Dim selectedDbItem As DatabaseItem = .OpenRunEvvezoBrowser.SelectedDatabaseItem.GetCurrentDbItemWithMyLongName
                        'Folder path, if called with onlyDisplaySelectedDBItem = False, will be folder containing selected item
                        ShowOpenDBItemDialog = .OpenRunEvvezoBrowser.FolderPath(Nothing, 0.0) & "\" & selectedDbItem.Name
                    Else
                        ShowOpenDBItemDialog = String.Empty
                    End If
                Else
                    ShowOpenDBItemDialog = String.Empty
                End If
            End With
        End Using
    End Function

    ''' <summary>
    ''' Ask user to specify folder and save as name
    ''' </summary>
    ''' <param name="targetDB">Target DB</param>
    ''' <param name="recentFolderType">Type of folder with target DB to start dialog in</param>
    ''' <param name="dialogTitle">Title to be shown in dialog</param>
    ''' <returns>Empty string if dialog is cancelled, else returns fully-qualified item address</returns>
    ''' <remarks>Does not work with temporary DBs</remarks>
    Public Function ShowSaveDBItemDialog(targetDB As FUTUREDatabase, recentFolderType As FUTUREDatabase.RecentFolderTypes,
                                         Optional dbItemFilter As EvvezoBrowser.TypesToOpen = EvvezoBrowser.TypesToOpen.All,
                                         Optional ByVal dialogTitle As String = "",
                                         Optional ByVal initialValue As String = "") As String
        ' Checked before the title is built, since the default title reads targetDB.Address.
        If targetDB Is Nothing Then Throw New FUTUREException("Database not specified")
        If String.IsNullOrWhiteSpace(dialogTitle) Then dialogTitle = String.Format("Save item in {0}", targetDB.Address)

        Using saveAsDialog As New frmSaveAsExplorer(targetDB.Address, recentFolderType)
            With saveAsDialog
                .DialogTitle = dialogTitle
                .SaveAsEvvezoBrowser.TypeToOpen(True) = dbItemFilter
                ' Only the short name goes in the box. The folder comes from the browser's current
                ' position.
                .NameTextBox.Text = DatabaseItem.ShortNameFromLongNameString(initialValue)
                If .ShowDialog(fMainForm) = DialogResult.OK Then
                    ' The result is built from the label's displayed text, so that label must hold
                    ' the full folder path. For example, "X\Y" and name "Z" give "X\Y\Z".
                    ShowSaveDBItemDialog = .FullPathLabel.Text & "\" & .NewItemName
                Else
                    ShowSaveDBItemDialog = String.Empty
                End If
            End With
        End Using
    End Function

    ''' <summary>
    ''' The serializer is built from the runtime type, so a derived object writes its own fields. A
    ''' Nothing item fails on GetType. An existing file is overwritten, not appended to.
    ''' </summary>
    Public Sub SerializeToXMLFile(itemToSerialize As Object, filename As String)
        Dim serializerToXML = New XmlSerializer(itemToSerialize.GetType)
        Using sw As New IO.StreamWriter(filename)
            serializerToXML.Serialize(sw, itemToSerialize)
            sw.Close()
        End Using
    End Sub

    ''' <summary>
    ''' StringWriter reports UTF-16, so the XML declaration says utf-16 even if the string is later
    ''' saved in another encoding.
    ''' </summary>
    Public Function SerializeToXMLString(itemToSerialize As Object) As String
        Dim sb As New StringBuilder
        Dim serializerToXML = New XmlSerializer(itemToSerialize.GetType)
        Using sw As New IO.StringWriter(sb)
            serializerToXML.Serialize(sw, itemToSerialize)
        End Using
        ' Read after the writer is disposed. Disposing the StringWriter leaves the StringBuilder's
        ' content in place.
        SerializeToXMLString = sb.ToString
    End Function

    ''' <summary>
    ''' Function DeserializeFromXMLFile
    ''' </summary>
    ''' <typeparam name="T">Object type
    ''' </typeparam>
    ''' <param name="filename">File name
    ''' </param>
    ''' <returns>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function DeserializeFromXMLFile(Of T)(filename As String) As T
        ' T should match the type the file was written from, because the root element is named
        ' after the runtime type used when saving. A missing file throws from StreamReader, and
        ' malformed XML throws InvalidOperationException.
        Dim serializerFromXML = New XmlSerializer(GetType(T))
        Using file As New IO.StreamReader(filename)
            DeserializeFromXMLFile = DirectCast(serializerFromXML.Deserialize(Xml.XmlReader.Create(file)), T)
        End Using
    End Function

    Public Function DeserializeFromXMLString(Of T)(XMLString As String) As T
        ' An empty or non-XML string throws InvalidOperationException, and Nothing throws from
        ' StringReader.
        Dim serializerFromXML = New XmlSerializer(GetType(T))
        Using textReader As New IO.StringReader(XMLString)
            DeserializeFromXMLString = DirectCast(serializerFromXML.Deserialize(Xml.XmlReader.Create(textReader)), T)
        End Using
    End Function
End Module
