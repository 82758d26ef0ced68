' Dialog where the user picks a licence level and enters a licence code, validated either against
' this machine's installation ID or against a licence code stored in an Oracle or SQL Server
' database. Choosing machine or database mode, browsing for a database or leaving the path box all
' route through SetControlEnablingAndDisplayRelevantID, which resolves the database into
' m_DatabaseForId and updates the ID label and code box. On load the saved user settings choose
' the mode and pre-select a licence level. OK validates the code, writes the outcome to the user
' settings (and to the database in database mode), reloads the application's licence level and
' closes with DialogResult.OK.
Imports FUTURE.Utilities
Imports FUTURE.FormTools
Imports System.ComponentModel

Friend Class EnterPinForm

    ''' <summary>
    ''' True until the constructor finishes, so CheckedChanged events raised while
    ''' InitializeComponent builds the radio buttons are ignored.
    ''' </summary>
    Private m_Initialising As Boolean = True
    ''' <summary>
    ''' Database resolved from the path box; cleared whenever machine mode is chosen or the database
    ''' is rejected as file-based.
    ''' </summary>
    Private m_DatabaseForId As FUTUREDatabase

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ApplyOSFont(Me)
        m_Initialising = False
    End Sub

    Private Sub CancelButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
        ' A DialogResult ends ShowDialog as Hide does on Windows; Mono re-enables the forms ShowDialog disabled only when one is set.
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub DatabaseBrowseButton_Click(sender As Object, e As EventArgs) Handles DatabaseBrowseButton.Click
        Try
            ' Wait cursor is shown while the file dialog is open; the Finally block restores the
            ' default cursor even if the dialog throws.
            Dim SaveCursor = Cursors.WaitCursor
            Utilities.SetMicePointers(SaveCursor)

            Dim OFD = New FutureOpenFileDialog().OFD
            OFD.Title = "Specify database"

            If OFD.ShowDialog(fMainForm) = System.Windows.Forms.DialogResult.OK Then
                ' A chosen path is copied into the box only when the file exists, and the database
                ' is then resolved straight away rather than waiting for the box to be validated.
                If My.Computer.FileSystem.FileExists(OFD.FileName) Then
                    DatabaseTextBox.Text = OFD.FileName
                    SetControlEnablingAndDisplayRelevantID()
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        Finally
            Dim SaveCursor = Cursors.Default
            Utilities.SetMicePointers(SaveCursor)
        End Try
    End Sub

    ''' <summary>
    ''' Lets code read the database only in database mode, so machine mode passes Nothing to the PIN
    ''' check even if a database is still held.
    ''' </summary>
    Private ReadOnly Property DatabaseForId As FUTUREDatabase
        'Only picks up a database if 'for database' option selected
        Get
            If DatabaseRadioButton.Checked Then
                Return m_DatabaseForId
            Else
                Return Nothing
            End If
        End Get
    End Property


    Private Sub SetDatabaseFromDatabaseTextBox()
        ' The lookup is repeated only when nothing is held yet or the trimmed box text differs
        ' from the held database's address, so repeated validation of an unchanged path does no
        ' lookup.
        If m_DatabaseForId Is Nothing OrElse m_DatabaseForId.Address <> Trim(DatabaseTextBox.Text) Then
            m_DatabaseForId = FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text)
            If m_DatabaseForId IsNot Nothing Then
                With m_DatabaseForId
                    ' Only Oracle and SQL Server databases are accepted; any other type is
                    ' discarded so the caller shows "Database not found".
                    If Not (.DatabaseType = Module1.DatabaseType.ftOracle Or .DatabaseType = Module1.DatabaseType.ftMicrosoftSQLServer) Then
                        'ServerAuthorisation() does not support use of .ftrs or .ftrx databases in this way
                        EvvezoTaskDialog.ShowWarningMessage(Me, "Cannot use a file-based (.ftrs or .ftrx) database for licence authorisation")
                        m_DatabaseForId = Nothing
                        Exit Sub
                    End If

                    ' The result is used as a condition, so a nonzero licence level fills the code
                    ' box with the code stored in the database; otherwise the box is emptied.
                    If FutureApp.GetLicenceLevelFromPIN(m_DatabaseForId.LicenseCode, m_DatabaseForId) Then
                        CodeTextBox.Text = m_DatabaseForId.LicenseCode
                    Else
                        CodeTextBox.Text = ""
                    End If
                End With
            End If
        End If
    End Sub

    Private Sub EnterPinForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Errors are skipped statement by statement, so a bad saved setting cannot stop the form
        ' from loading.
        On Error Resume Next
        If MyFutureUserSettings.AuthorisationFromDatabase Then
            DatabaseRadioButton.Checked = True
            DatabaseTextBox.Text = MyFutureUserSettings.DatabaseForLicenseAuthorisation
        Else
            MachineRadioButton.Checked = True
        End If

        SetControlEnablingAndDisplayRelevantID()

        If MyFutureUserSettings.IsUsingCommunityLicence Then
            CommunityLicenceRadioButton.Checked = True
        ElseIf IsNumeric(CodeTextBox.Text) Then
            Select Case FutureApp.GetLicenceLevelFromPIN(CodeTextBox.Text, DatabaseForId)
                Case FUTUREApplication.LicenceLevels.Professional
                    ProfessionalLicenseRadioButton.Checked = True
                Case FUTUREApplication.LicenceLevels.Enterprise
                    EnterpriseLicenceRadioButton.Checked = True
                Case Else
                    CommunityLicenceRadioButton.Checked = True
            End Select
        Else
            EnterpriseLicenceRadioButton.Checked = True
        End If

        With My.Application.Info
            versionLabel.Text = String.Format("{0} - Version {1}", .ProductName, .Version.ToString)
        End With
    End Sub

    Private Sub okButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        Try
            If LicenceTermsCheckBox.Checked = False Then
                EvvezoTaskDialog.ShowWarningMessage(Me, "In order to use FUTURE, even under a free 'Community' licence, you need to accept the licence terms, such as the prohibition on reverse engineering. ", "Please accept license terms")
            Else
                Dim levelFromRadioButtons = FUTUREApplication.LicenceLevels.None
                If CommunityLicenceRadioButton.Checked Then
                    levelFromRadioButtons = FUTUREApplication.LicenceLevels.Community
                ElseIf IsNumeric(CodeTextBox.Text) Then
                    If DatabaseRadioButton.Checked AndAlso DatabaseForId Is Nothing Then
                        levelFromRadioButtons = FUTUREApplication.LicenceLevels.None
                    Else
                        levelFromRadioButtons = FutureApp.GetLicenceLevelFromPIN(CodeTextBox.Text, DatabaseForId)
                    End If
                End If

                ' The enum is tested as a Boolean, so any nonzero level is accepted and zero is
                ' rejected.
                If levelFromRadioButtons Then
                    SecurityOK = True
                    ' The decoded level wins over the radio buttons; the user is told when the
                    ' code's level differs from the button they selected.
                    If levelFromRadioButtons = FUTUREApplication.LicenceLevels.Enterprise AndAlso Not EnterpriseLicenceRadioButton.Checked Then
                        EvvezoTaskDialog.ShowInformationMessage(Me, "The license code entered is an Enterprise license. FUTURES will be activated with Enterprise features.")
                    ElseIf levelFromRadioButtons = FUTUREApplication.LicenceLevels.Professional AndAlso Not ProfessionalLicenseRadioButton.Checked Then
                        EvvezoTaskDialog.ShowInformationMessage(Me, "The license code entered is a Professional license. FUTURES will be activated with Professional features.")
                    End If

                    If levelFromRadioButtons = FUTUREApplication.LicenceLevels.Community Then
                        MyFutureUserSettings.IsUsingCommunityLicence = True
                    Else
                        MyFutureUserSettings.IsUsingCommunityLicence = False

                        ' Non-community codes are stored either in the database itself with its
                        ' address in the settings, or as the machine's code in the settings.
                        If DatabaseRadioButton.Checked Then
                            MyFutureUserSettings.AuthorisationFromDatabase = True
                            MyFutureUserSettings.DatabaseForLicenseAuthorisation = DatabaseForId.Address
                            DatabaseForId.WriteLicenceCodeToDb(CodeTextBox.Text)
                        Else
                            MyFutureUserSettings.AuthorisationFromDatabase = False
                            MyFutureUserSettings.AuthorisationCode = CodeTextBox.Text
                        End If
                    End If
                    ' Settings are saved before the level is re-read from them, so the application
                    ' and the main form header reflect the new licence before the dialog closes.
                    MyFutureUserSettings.Save()
                    FutureApp.ReadLicenceLevelFromSettings()
                    fMainForm.RefreshFormHeader(True)
                    Me.DialogResult = DialogResult.OK
                    Me.Hide()
                Else
                    SecurityOK = False
                    EvvezoTaskDialog.ShowWarningMessage(Me, "Incorrect new licence key. Please enter it again. ")
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "FUTURES will shut down. Please contact Evvezo - tel +44 20 7946 0000 or email licensing@vendor.example. ")
        End Try
    End Sub

    ''' <summary>
    ''' One handler for both mode buttons; it runs for the button being unchecked as well as the one
    ''' being checked, so only the checked one acts.
    ''' </summary>
    Private Sub MachineRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles MachineRadioButton.CheckedChanged, DatabaseRadioButton.CheckedChanged
        Try
            If m_Initialising Then Exit Sub
            If CType(sender, RadioButton).Checked Then
                SetControlEnablingAndDisplayRelevantID()
            End If
        Catch ex As Exception
            'do nothing - next function will set the settings from the radio buttons - with correct error-trapping
        End Try
    End Sub

    ''' <summary>
    ''' Database mode enables the path controls and shows the resolved database's ID; machine mode
    ''' drops any held database, disables them and shows the installation ID derived from the
    ''' computer name.
    ''' </summary>
    Private Sub SetControlEnablingAndDisplayRelevantID()
        If DatabaseRadioButton.Checked Then
            DatabaseBrowseButton.Enabled = True
            DatabaseTextBox.Enabled = True
            DatabaseLabel.Enabled = True
            SetDatabaseFromDatabaseTextBox()
            If m_DatabaseForId IsNot Nothing Then
                IDlabel.Text = "Database ID: " & m_DatabaseForId.DbOrServerId
            Else
                IDlabel.Text = "Database not found"
            End If
        Else
            m_DatabaseForId = Nothing
            DatabaseBrowseButton.Enabled = False
            DatabaseTextBox.Enabled = False
            DatabaseLabel.Enabled = False
            IDlabel.Text = "Installation ID: " & FutureApp.NameToID(My.Computer.Name)
            If MyFutureUserSettings.AuthorisationCode Then
                CodeTextBox.Text = MyFutureUserSettings.AuthorisationCode
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the path box, so a typed path is resolved without pressing Browse.
    ''' </summary>
    Private Sub DatabaseTextBox_Validating(sender As Object, e As CancelEventArgs) Handles DatabaseTextBox.Validating
        Try
            SetControlEnablingAndDisplayRelevantID()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub LicenceRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles EnterpriseLicenceRadioButton.CheckedChanged, CommunityLicenceRadioButton.CheckedChanged, ProfessionalLicenseRadioButton.CheckedChanged
        Try
            Dim ChangedRadioButton = CType(sender, RadioButton)
            If ChangedRadioButton.Checked = False Then Exit Sub 'to avoid handling second, "off" event when selected changes from one button to another

            ' The Community licence needs no key, so the key group is disabled only while
            ' Community is selected.
            If ChangedRadioButton Is CommunityLicenceRadioButton Then
                LicenceKeyGroupBox.Enabled = False
            Else
                LicenceKeyGroupBox.Enabled = True
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ID shown on the label without its prefix, with "NOT FOUND" standing in when
    ''' database mode has no resolved database.
    ''' </summary>
    Private Function GetCurrentIdOnForm() As String
        If DatabaseRadioButton.Checked Then
            If m_DatabaseForId IsNot Nothing Then
                Return m_DatabaseForId.DbOrServerId
            Else
                Return "NOT FOUND"
            End If
        Else
            Return FutureApp.NameToID(My.Computer.Name)
        End If
    End Function

    Private Sub CopyIdButton_Click(sender As Object, e As EventArgs) Handles CopyIdButton.Click
        Try
            Clipboard.SetText(GetCurrentIdOnForm())
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

End Class
