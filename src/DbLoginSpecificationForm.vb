''' <summary>
''' Asks for the login of a SQL Server or Oracle database and writes it to the password-encrypted
''' .ftrl file at the address given. An existing file is read first so its values can be edited.
''' </summary>
Public Class DbLoginSpecificationForm

    ''' <summary>
    ''' Holds the login for the form's whole life; the constructor fills the boxes from it, and
    ''' ReadBoxes copies the boxes back into it before each test or save.
    ''' </summary>
    Private ReadOnly m_Content As FtrlContent

    Public Sub New(ByVal FtrlAddress As String)
        InitializeComponent()
        ' SQL Server is the default for a new file; reading an existing file replaces it, and
        ' FilePassword is what the file is encrypted with.
        m_Content = New FtrlContent With {.FileAddress = FtrlAddress, .FilePassword = GenericDatabase.FtrlFilePassword, .DatabaseType = DatabaseType.ftMicrosoftSQLServer}
        If IO.File.Exists(FtrlAddress) Then m_Content.ReadFromFile()
        Me.Text = "Database login - " & IO.Path.GetFileName(FtrlAddress)
        ' Index 1 is Oracle and 0 is SQL Server, the same mapping ReadBoxes uses when it reads the
        ' box back.
        DatabaseTypeComboBox.SelectedIndex = If(m_Content.DatabaseType = DatabaseType.ftOracle, 1, 0)
        ServerTextBox.Text = m_Content.ServerName
        ' A stored port of 0 shows as a blank box, and ReadBoxes turns a blank box back into 0 for
        ' SQL Server or 1521 for Oracle.
        PortTextBox.Text = If(m_Content.Port = 0, "", m_Content.Port.ToString)
        DatabaseTextBox.Text = m_Content.DatabaseName
        UserTextBox.Text = m_Content.UserName
        PasswordTextBox.Text = m_Content.DatabasePassword
        WindowsLoginCheckBox.Checked = m_Content.UseWindowsLogin
        ' The box shows only whether a location is stored; ReadBoxes rebuilds the location from
        ' the current file address.
        RestrictLocationCheckBox.Checked = Not String.IsNullOrWhiteSpace(m_Content.RequiredFileUncName)
        PreventUnlistedUsersCheckBox.Checked = m_Content.PreventUnlistedUsers
    End Sub

    ''' <summary>
    ''' Copies the boxes into the login. A blank or non-numeric port is 0 (SQL Server's default
    ''' port), or 1521 for Oracle.
    ''' </summary>
    Private Sub ReadBoxes()
        With m_Content
            .DatabaseType = If(DatabaseTypeComboBox.SelectedIndex = 1, DatabaseType.ftOracle, DatabaseType.ftMicrosoftSQLServer)
            .ServerName = Trim(ServerTextBox.Text)
            ' Numeric text too large for an Integer makes CInt throw, and the callers' Catch
            ' blocks report that.
            .Port = If(IsNumeric(PortTextBox.Text), CInt(PortTextBox.Text), If(.DatabaseType = DatabaseType.ftOracle, 1521, 0))
            .DatabaseName = Trim(DatabaseTextBox.Text)
            .UserName = Trim(UserTextBox.Text)
            .DatabasePassword = PasswordTextBox.Text
            .UseWindowsLogin = WindowsLoginCheckBox.Checked
            .RequiredFileUncName = If(RestrictLocationCheckBox.Checked, Utilities.UNCPath(.FileAddress), "")
            .PreventUnlistedUsers = PreventUnlistedUsersCheckBox.Checked
        End With
    End Sub

    Private Sub WindowsLoginCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles WindowsLoginCheckBox.CheckedChanged
        ' Only the Enabled state changes, so ReadBoxes still copies whatever user and password
        ' text remains.
        UserTextBox.Enabled = Not WindowsLoginCheckBox.Checked
        PasswordTextBox.Enabled = Not WindowsLoginCheckBox.Checked
    End Sub

    Private Sub TestButton_Click(sender As Object, e As EventArgs) Handles TestButton.Click
        Try
            ReadBoxes()
            SetMicePointers(Cursors.WaitCursor)
            ' The test uses the current boxes without saving; a False result shows nothing here.
            If m_Content.TestConnection() Then
                EvvezoTaskDialog.EvvezoMessageBox.Show("Connection succeeded.", "Database login", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ' Restores the cursor even when ReadBoxes or the test throws.
            SetMicePointers(Cursors.Default)
        End Try
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ReadBoxes()
            ' The check runs after trimming, so a server or database of only spaces counts as
            ' empty.
            If m_Content.ServerName = "" Or m_Content.DatabaseName = "" Then
                EvvezoTaskDialog.EvvezoMessageBox.Show("Please enter the server and the database.", "Database login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' The dialog closes with OK only if the write succeeds; if it throws, the form stays
            ' open.
            m_Content.WriteToFile()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
