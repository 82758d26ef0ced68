' Runs a modal dialog for viewing and changing who may write to and read one database run. The
' path in DBBox resolves m_DB. Each change of runNameBox resolves m_Run and reloads three lists
' from the database: users with write access, users with read-only access, and users with neither.
' The arrow buttons move names only between neighbouring lists (write and read, read and none),
' and the option buttons choose a Public, List or Private rule for each kind of access. OK checks
' that the run exists, is unlocked and is writable, then stores the rules and both lists on m_Run.
' DBBox must be set before runNameBox, because changing DBBox empties the run name.
Imports FutureUtilities

Partial Friend Class frmPermissionsForDbRun
    Inherits FutureBaseModalForm

    ''' <summary>
    ''' Database and run resolved from the two text boxes. The TextChanged handlers replace them,
    ''' and OK reads them and refuses to save while either is Nothing.
    ''' </summary>
    Dim m_DB As FUTUREDatabase
    Dim m_Run As DatabaseRun
    ''' <summary>
    ''' Fills the boxes from a database item; a Nothing item leaves the form blank.
    ''' </summary>
    Public Sub Initialize(ByVal initialDBItem As DatabaseItem)

        If initialDBItem IsNot Nothing Then

            ' DBBox is set first because its TextChanged handler resolves m_DB and empties
            ' runNameBox. The run name assigned next therefore survives and triggers the load of
            ' that run's permissions.
            DBBox.Text = initialDBItem.Database.Address
            Dim tempRun As DatabaseRun = TryCast(initialDBItem, DatabaseRun)
            If tempRun IsNot Nothing Then

                runNameBox.Text = tempRun.LongName

            Else

                ' A database item that is not a run leaves the run name empty, so no run is
                ' loaded.
                runNameBox.Text = ""

            End If

        End If

    End Sub

    ''' <summary>
    ''' Selects a database without a run; Nothing leaves the boxes as they are.
    ''' </summary>
    Public Sub Initialize(ByVal initialDatabase As FUTUREDatabase)

        If Not initialDatabase Is Nothing Then

            DBBox.Text = initialDatabase.Address
            ' This also clears the run when the address equals the current text, since setting
            ' DBBox to the same text raises no TextChanged.
            runNameBox.Text = ""

        End If

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Applies the system font to the form, passing the eight list-moving buttons as the filter
        ' list.
        FormTools.ApplyOSFontFiltered(Me, {addButton, addAllButton, removeButton, _
                                       removeAllButton, addButton2, addAllButton2, _
                                       removeButton2, removeAllButton2})

    End Sub

    ''' <summary>
    ''' Lets the user pick a database file and puts its path in DBBox, whose handler then resolves
    ''' m_DB and clears the run name.
    ''' </summary>
    Private Sub browse1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles browse1.Click
        On Error GoTo ErrHand
        Dim cd1 As System.Windows.Forms.OpenFileDialog
        Dim lastCursor As System.Windows.Forms.Cursor

        ' The wait cursor goes back to the default on every exit: cancel, success and error.
        lastCursor = Cursors.WaitCursor
        SetMicePointers(lastCursor)
        cd1 = New FutureOpenFileDialog().OFD
        cd1.FileName = "" 'no default filename
        cd1.Title = "Specify database"
        cd1.ShowDialog(fMainForm)
        ' An empty file name after the dialog closes counts as a cancel and leaves DBBox
        ' unchanged.
        If Len(cd1.FileName) = 0 Then
            lastCursor = Cursors.Default
            SetMicePointers(lastCursor)
            Exit Sub 'User cancelled dialog box
        End If
        DBBox.Text = cd1.FileName
        cd1 = Nothing
        lastCursor = Cursors.Default
        SetMicePointers(lastCursor)
        Exit Sub

' Reports the error and still restores the cursor.
ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)
        lastCursor = Cursors.Default
        SetMicePointers(lastCursor)

    End Sub

    ''' <summary>
    ''' Resolves the database again on every change of the text and empties the run name. Emptying
    ''' the run name also fires runNameBox_TextChanged, which clears the three lists.
    ''' </summary>
    Private Sub DBBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DBBox.TextChanged

        ' Errors from the lookup are ignored, so a partial or invalid path typed into the box
        ' produces no message.
        On Error Resume Next

        m_DB = FutureApp.FutureDatabaseFromAddress(DBBox.Text)
        runNameBox.Text = ""

    End Sub

    ''' <summary>
    ''' Saves the chosen rules and user lists to m_Run after a chain of guards. Each guard shows a
    ''' message and exits without saving when there is no database, no run, a locked run, or no
    ''' write permission and no administrator override.
    ''' </summary>
    Private Sub okButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okButton.Click
       
        On Error GoTo ErrHand
        Dim readRule As DatabaseItem.RunPermissionRules
        Dim writeRule As DatabaseItem.RunPermissionRules
        Dim usersWithWritePermission() As String
        Dim usersWithReadOnlyPermission() As String

        If m_DB Is Nothing Then

            EvvezoTaskDialog.EvvezoMsgBox("Unable to find the database '" + DBBox.Text + "'", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
            Exit Sub

        End If

        If m_Run Is Nothing Then

            EvvezoTaskDialog.EvvezoMsgBox("Unable to find the run '" + runNameBox.Text + "'", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
            Exit Sub

        End If

        ' A locked run cannot be changed here; the message depends on whether the current user
        ' holds the lock.
        If m_Run.Locked Then

            If m_Run.NameOfUserLockingRun = FutureApp.UserName Then

                EvvezoTaskDialog.EvvezoMsgBox("The Model '" + runNameBox.Text + "' is opened by you. " + _
                              "To set its permissions, click on FUTURES Main Menu > File > User Permissions for Current Model", _
                              MsgBoxStyle.Exclamation, "Evvezo FUTURES")

            Else

                EvvezoTaskDialog.EvvezoMsgBox("The Model '" + runNameBox.Text + _
                              "' is locked by " + m_Run.NameOfUserLockingRun + _
                              "' so you cannot change its permission settings. ", MsgBoxStyle.Exclamation, "Evvezo FUTURES")

            End If

            Exit Sub

        End If

        Dim thisIndex As Integer
        ' The wait cursor is set only after the database, run and lock checks pass, and each later
        ' exit before saving restores it.
        Dim lastCursor = Cursors.WaitCursor
        SetMicePointers(lastCursor)

        ' Without write permission only an administrator may continue, after confirming; other
        ' users get a message and nothing is saved.
        If Not m_Run.WritePermission Then

            If m_DB.Administrator Then

                ' For an administrator, any answer other than No jumps to CntinueAdministrator and
                ' the save goes ahead; No restores the cursor and exits.
                If MsgBoxResult.No <> EvvezoTaskDialog.EvvezoMsgBox("You do not have write permission for the run '" + _
                                                        runNameBox.Text + "'. Without write permission, you cannot change " + _
                                                        "the run's permission settings. " + _
                                                        "Do you want to use your administrator privileges to grant yourself write permission?", _
                      MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                      "Problems with write permission") Then GoTo CntinueAdministrator
                    lastCursor = Cursors.Default
                    SetMicePointers(lastCursor)
                    Exit Sub

            Else

                EvvezoTaskDialog.EvvezoMsgBox("You do not have write permission for the run '" + _
                                           runNameBox.Text + "'. Without write permission, you cannot change " + _
                                           "the run's permission settings.", _
                                           MsgBoxStyle.Exclamation, _
                                           "Problems with write permission")
                lastCursor = Cursors.Default
                SetMicePointers(lastCursor)
                Exit Sub

            End If
        End If
CntinueAdministrator:

        ' Option buttons map to rules by precedence: Private first, then List, and Public when
        ' neither is checked.
        If writePrivateOption.Checked Then

            writeRule = DatabaseItem.RunPermissionRules.ftPrivate

        ElseIf writeListOption.Checked Then

            writeRule = DatabaseItem.RunPermissionRules.ftList

        Else

            writeRule = DatabaseItem.RunPermissionRules.ftPublic

        End If

        ' The read rule uses the same mapping; when the write rule is Public,
        ' adjustEnabledControls has already forced the read rule to Public.
        If readPrivateOption.Checked Then

            readRule = DatabaseItem.RunPermissionRules.ftPrivate

        ElseIf readListOption.Checked Then

            readRule = DatabaseItem.RunPermissionRules.ftList

        Else

            readRule = DatabaseItem.RunPermissionRules.ftPublic

        End If

        ' The rules are assigned before the lists, and both lists are passed even when the
        ' matching rule is not List.
        m_Run.WritePermissionRule = writeRule
        m_Run.ReadPermissionRule = readRule

        ' ReDim to Count - 1 gives an empty array when the list is empty, so
        ' SpecifyUserPermissionsList receives arrays, never Nothing.
        ReDim usersWithWritePermission(writeList.Items.Count - 1)

        For thisIndex = 0 To writeList.Items.Count - 1

            usersWithWritePermission(thisIndex) = CStr(writeList.Items(thisIndex))

        Next thisIndex

        ReDim usersWithReadOnlyPermission(readList.Items.Count - 1)

        For thisIndex = 0 To readList.Items.Count - 1

            usersWithReadOnlyPermission(thisIndex) = CStr(readList.Items(thisIndex))

        Next thisIndex

        ' noPermList is not passed, so users left there appear in neither array. The current user
        ' was never loaded into the lists, so neither array contains that user.
        m_Run.SpecifyUserPermissionsList(usersWithWritePermission, usersWithReadOnlyPermission)
        lastCursor = Cursors.Default
        SetMicePointers(lastCursor)
        Me.Close()
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Moves the selected names from readList to writeList, granting write access.
    ''' </summary>
    Private Sub removeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles removeButton.Click

        On Error GoTo ErrHand
        ' Loop backwards from the end
        Dim i As Short
        ' Counting down keeps the indices of unvisited items valid after each RemoveAt. With A, B,
        ' C where A and C are selected, i = 3 moves C, i = 2 skips B and i = 1 moves A, so
        ' writeList gains C and then A.
        For i = readList.Items.Count To 1 Step -1
            ' If the item is selected
            If readList.GetSelected(i - 1) Then
                ' Add it to the selected items list box
                writeList.Items.Add(readList.Items.Item(i - 1))
                ' and remove it from the available items
                readList.Items.RemoveAt(i - 1)
            End If
        Next i
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    Private Sub removeAllButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles removeAllButton.Click

        On Error GoTo ErrHand
        ' Moves every name from readList to writeList; the backward loop appends them reversed, so
        ' A, B, C arrive as C, B, A.
        Dim i As Short
        ' Loop backwards from the end of the list
        For i = readList.Items.Count To 1 Step -1
            ' adding everything to the selected items listbox...
            writeList.Items.Add(readList.Items.Item(i - 1))
            ' ...and removing it from the available items listbox
            readList.Items.RemoveAt(i - 1)
        Next i
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Moves the selected names from writeList back to readList, where they keep read-only access.
    ''' </summary>
    Private Sub addButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles addButton.Click

        On Error GoTo ErrHand
        ' Loop backwards from the end
        Dim i As Short
        For i = writeList.Items.Count To 1 Step -1
            ' If the item is selected
            If writeList.GetSelected(i - 1) Then
                ' Add it to the selected items list box
                readList.Items.Add(writeList.Items.Item(i - 1))
                ' and remove it from the available items
                writeList.Items.RemoveAt(i - 1)
            End If
        Next i
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    Private Sub addAllButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles addAllButton.Click

        On Error GoTo ErrHand
        ' Moves all names from writeList to readList, reversed like the other All buttons.
        Dim i As Short
        ' Loop backwards from the end of the list
        For i = writeList.Items.Count To 1 Step -1
            ' adding everything to the selected items listbox...
            readList.Items.Add(writeList.Items.Item(i - 1))
            ' ...and removing it from the available items listbox
            writeList.Items.RemoveAt(i - 1)
        Next i
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Moves the selected names from noPermList to readList; names reach writeList only by passing
    ''' through readList.
    ''' </summary>
    Private Sub removeButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles removeButton2.Click

        On Error GoTo ErrHand
        ' Loop backwards from the end
        Dim i As Short
        For i = noPermList.Items.Count To 1 Step -1
            ' If the item is selected
            If noPermList.GetSelected(i - 1) Then
                ' Add it to the selected items list box
                readList.Items.Add(noPermList.Items.Item(i - 1))
                ' and remove it from the available items
                noPermList.Items.RemoveAt(i - 1)
            End If
        Next i
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    Private Sub removeAllButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles removeAllButton2.Click

        On Error GoTo ErrHand

        ' Moves every name from noPermList to readList, reversed.
        Dim i As Short
        ' Loop backwards from the end of the list
        For i = noPermList.Items.Count To 1 Step -1
            ' adding everything to the selected items listbox...
            readList.Items.Add(noPermList.Items.Item(i - 1))
            ' ...and removing it from the available items listbox
            noPermList.Items.RemoveAt(i - 1)
        Next i
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Moves the selected names from readList to noPermList.
    ''' </summary>
    Private Sub addButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles addButton2.Click
        On Error GoTo ErrHand
        ' Loop backwards from the end
        Dim i As Short
        For i = readList.Items.Count To 1 Step -1
            ' If the item is selected
            If readList.GetSelected(i - 1) Then
                ' Add it to the available items
                noPermList.Items.Add(readList.Items.Item(i - 1))
                ' and remove it from the selected items list box
                readList.Items.RemoveAt(i - 1)
            End If
        Next i
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    Private Sub addAllButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles addAllButton2.Click

        On Error GoTo ErrHand
        ' Moves every name from readList to noPermList, reversed. None of these moves reaches the
        ' database until OK saves.
        Dim i As Short

        ' Loop backwards from the end of the list
        For i = readList.Items.Count To 1 Step -1
            ' adding everything to the available items listbox...
            noPermList.Items.Add(readList.Items.Item(i - 1))
            ' ...and removing it from the selected items listbox
            readList.Items.RemoveAt(i - 1)
        Next i
        Exit Sub

ErrHand:
        ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Closes without saving; moves made in the lists are lost, because nothing is written until
    ''' OK.
    ''' </summary>
    Private Sub cancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cancelButton_Renamed.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Keeps the read options and the list labels consistent with the chosen rules.
    ''' </summary>
    Private Sub adjustEnabledControls()

        ' Public write forces Public read and locks the read choices. Checking readPublicOption
        ' here fires its CheckedChanged, which calls this method again; that nested call finds the
        ' same state, so the outcome is unchanged.
        If writePublicOption.Checked Then

            readPublicOption.Checked = True
            readPublicOption.Enabled = False
            readListOption.Enabled = False
            readPrivateOption.Enabled = False

        Else

            readPublicOption.Enabled = True
            readListOption.Enabled = True
            readPrivateOption.Enabled = True

        End If

        ' Each list label is enabled only while its matching List rule is chosen.
        If writeListOption.Checked Then

            writeListLabel.Enabled = True

        Else

            writeListLabel.Enabled = False

        End If

        If readListOption.Checked Then

            readListLabel.Enabled = True

        Else

            readListLabel.Enabled = False

        End If

        ' The label for users without access is enabled when either rule uses a list.
        If (readListOption.Checked Or writeListOption.Checked) Then

            noPermLabel.Enabled = True

        Else

            noPermLabel.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Loads the named run's current rules and fills the three user lists from three queries.
    ''' </summary>
    Private Sub runNameBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles runNameBox.TextChanged

        On Error GoTo ErrHand
        Dim currentPermissionRulesTable As DataTable
        Dim thisRow As Integer
        Dim foundMatch As Boolean
        Dim thisIndex As Integer
        Dim nonAdminUser As String
        Dim saveRuleString As String

        ' Clearing first means an unknown run name leaves all three lists empty rather than still
        ' showing the previous run.
        writeList.Items.Clear()
        readList.Items.Clear()
        noPermList.Items.Clear()

        ' m_DB may still be Nothing if DBBox was never resolved, so the lookup is tried once more.
        If m_DB Is Nothing Then

            m_DB = FutureApp.FutureDatabaseFromAddress(DBBox.Text)

        End If
        If m_DB IsNot Nothing Then
            m_Run = m_DB.DatabaseRunFromLongName(runNameBox.Text)
            If Not m_Run Is Nothing Then
                ' Single quotes in IDs and user names are doubled so they stay inside the SQL
                ' string literals. Row 0 is read without a count check, so a run with no row ends
                ' in ErrHand.
                currentPermissionRulesTable = m_DB.OpenDataTable( _
                           "SELECT WritePermissionRule, ReadPermissionRule FROM Runs WHERE Run = '" + _
                           Replace(m_Run.ID, "'", "''") + "'", Nothing)

                ' Stored rule text maps to the option buttons: "List" and "Private" by name.
                ' Anything else, including a null turned into an empty string, selects Public.
                saveRuleString = RemoveDBNullsFromString(currentPermissionRulesTable.Rows(0).Item("WritePermissionRule"), "")
                Select Case saveRuleString

                    Case "List"
                        writeListOption.Checked = True

                    Case "Private"
                        writePrivateOption.Checked = True

                    Case Else
                        writePublicOption.Checked = True

                End Select

                saveRuleString = RemoveDBNullsFromString(currentPermissionRulesTable.Rows(0).Item("ReadPermissionRule"), "")
                Select Case saveRuleString

                    Case "List"
                        readListOption.Checked = True

                    Case "Private"
                        readPrivateOption.Checked = True

                    Case Else
                        readPublicOption.Checked = True

                End Select

                currentPermissionRulesTable.Dispose()
                ' Access-list entries for this run, leaving out the current user, who is never
                ' shown in any list.
                currentPermissionRulesTable = m_DB.OpenDataTable _
                           ("SELECT * FROM RunAccessLists WHERE " + _
                            "Run = '" + Replace(m_Run.ID, "'", "''") + "' AND FutureUser <> '" + Replace(FutureApp.UserName, "'", "''") + "'", Nothing)

                For thisRow = 0 To currentPermissionRulesTable.Rows.Count - 1

                    ' A row whose WritePermission is null counts as write access; only an explicit
                    ' False puts the user in readList.
                    If RemoveDBNullsFromBoolean _
                        (currentPermissionRulesTable.Rows(thisRow).Item("WritePermission"), True) Then

                        writeList.Items.Add(currentPermissionRulesTable.Rows(thisRow).Item("FutureUser"))

                    Else

                        readList.Items.Add(currentPermissionRulesTable.Rows(thisRow).Item("FutureUser"))

                    End If

                Next thisRow

                currentPermissionRulesTable.Dispose()
                ' Every other known user, sorted and without duplicates, is a candidate for
                ' noPermList.
                currentPermissionRulesTable = m_DB.OpenDataTable("SELECT DISTINCT FutureUser FROM UserWindowsIDs WHERE FutureUser <> '" + _
                           Replace(FutureApp.UserName, "'", "''") + "' ORDER BY FutureUser", Nothing)

                For thisRow = 0 To currentPermissionRulesTable.Rows.Count - 1

                    nonAdminUser = RemoveDBNullsFromString( _
                        currentPermissionRulesTable.Rows(thisRow).Item("FutureUser"), "")

                    ' Blank or whitespace-only names are skipped.
                    If Not String.IsNullOrWhiteSpace(nonAdminUser) Then

                        foundMatch = False
                        ' A user goes to noPermList only if not already in readList or writeList.
                        ' For example, with ann in readList and bob in writeList, the users ann,
                        ' bob and cy add only cy.
                        For thisIndex = 1 To readList.Items.Count
                            If CStr(readList.Items(thisIndex - 1)) = nonAdminUser Then

                                foundMatch = True
                                Exit For

                            End If
                        Next thisIndex

                        If Not foundMatch Then

                            For thisIndex = 1 To writeList.Items.Count
                                If CStr(writeList.Items(thisIndex - 1)) = nonAdminUser Then

                                    foundMatch = True
                                    Exit For

                                End If
                            Next thisIndex
                        End If

                        If Not foundMatch Then noPermList.Items.Add(nonAdminUser)

                    End If

                Next thisRow

                currentPermissionRulesTable.Dispose()
                ' Called explicitly because checking an option that is already checked raises no
                ' CheckedChanged, so the labels could otherwise still reflect the previous run.
                adjustEnabledControls()

            End If

        End If
        Exit Sub

' Any error while loading ends here with no message, and the run is cleared so that OK cannot
' save the partly loaded lists.
ErrHand:
        m_Run = Nothing
    End Sub

    ''' <summary>
    ''' Each option handler acts only when its button becomes checked. A change within a group
    ''' unchecks one button and checks another, so the controls are adjusted once per change.
    ''' </summary>
    Private Sub writePublicOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles writePublicOption.CheckedChanged

        If eventSender.Checked Then

            adjustEnabledControls()

        End If

    End Sub

    Private Sub writeListOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles writeListOption.CheckedChanged

        If eventSender.Checked Then

            adjustEnabledControls()

        End If

    End Sub

    Private Sub writePrivateOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles writePrivateOption.CheckedChanged

        If eventSender.Checked Then

            adjustEnabledControls()

        End If

    End Sub

    Private Sub readPublicOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles readPublicOption.CheckedChanged

        If eventSender.Checked Then

            adjustEnabledControls()

        End If

    End Sub

    Private Sub readListOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles readListOption.CheckedChanged

        If eventSender.Checked Then

            adjustEnabledControls()

        End If

    End Sub

    Private Sub readPrivateOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles readPrivateOption.CheckedChanged

        If eventSender.Checked Then

            adjustEnabledControls()

        End If

    End Sub

    ''' <summary>
    ''' Opens the run browser for the database path in DBBox, targeting runNameBox; errors are
    ''' reported through ErrorsFromGUI rather than raised.
    ''' </summary>
    Private Sub runBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles runBrowse.Click

        Try

            ShowOpenRunDialog(runNameBox, DBBox.Text, FUTUREDatabase.RecentFolderTypes.OpenRun, EvvezoBrowser.TypesToOpen.Models, False)

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

End Class
