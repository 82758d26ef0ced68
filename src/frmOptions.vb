''' <summary>
''' Tools/Options: the user settings kept in FuturesUserSettings (utility folder, formats,
''' calculation and database settings, display choices, AI service). OK stores and saves them.
''' </summary>
Public Class frmOptions

    ''' <summary>
    ''' Loads the current settings into the controls, so the dialog opens showing the stored values.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        With MyFutureUserSettings
            utilityFolderBox.Text = FutureApp.UtilityDirectory
            DateFormatTextBox.Text = .MyDateFormat
            TimeFormatTextBox.Text = .MyTimeFormat
            ' Clamps the stored thread count to at most the control's Maximum, because assigning a
            ' Value outside the control's range raises an exception.
            ThreadsNumericUpDown.Value = Math.Max(0, Math.Min(ThreadsNumericUpDown.Maximum, .MaxNumberOfCalculationThreads))
            ' The timeout is stored in milliseconds but shown in whole seconds; integer division
            ' drops the remainder, so 120000 shows as 120 and 1500 as 1.
            TimeOutNumericUpDown.Value = Math.Max(0, Math.Min(TimeOutNumericUpDown.Maximum, .StandardDatabaseTimeOut \ 1000))
            RatesPerProdDayCheckBox.Checked = .ShowRatesPerProdDayNotCalDay
            OilCutCheckBox.Checked = .UseOilCutInsteadOfWaterCutInDeclineChart
            AIAddressTextBox.Text = .AIServiceAddress
            AIKeyTextBox.Text = .AIServiceKey
            AIModelTextBox.Text = .AIModel
        End With
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        Using Dialog As New FolderBrowserDialog With {.Description = "Folder for temporary utility files", .SelectedPath = utilityFolderBox.Text}
            If Dialog.ShowDialog(Me) = DialogResult.OK Then utilityFolderBox.Text = Dialog.SelectedPath
        End Using
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ' Returning without setting DialogResult keeps the dialog open, so the user can pick
            ' another folder.
            If Not IO.Directory.Exists(utilityFolderBox.Text) Then
                EvvezoTaskDialog.EvvezoMessageBox.Show("Please choose an existing folder for the utility files.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            FutureApp.UtilityDirectory = utilityFolderBox.Text
            With MyFutureUserSettings
                .MyDateFormat = DateFormatTextBox.Text
                .MyTimeFormat = TimeFormatTextBox.Text
                .MaxNumberOfCalculationThreads = CInt(ThreadsNumericUpDown.Value)
                ' Converts the seconds back to milliseconds, so 120 is saved as 120000.
                .StandardDatabaseTimeOut = CInt(TimeOutNumericUpDown.Value) * 1000
                .ShowRatesPerProdDayNotCalDay = RatesPerProdDayCheckBox.Checked
                .UseOilCutInsteadOfWaterCutInDeclineChart = OilCutCheckBox.Checked
                .AIServiceAddress = Trim(AIAddressTextBox.Text)
                .AIServiceKey = Trim(AIKeyTextBox.Text)
                .AIModel = Trim(AIModelTextBox.Text)
                ' Writes the settings after every property has been assigned; if this throws, the
                ' earlier assignments stay in memory unsaved.
                .Save()
            End With
            ' The shared AI client is built again with the new address and key on next use.
            m_sharedOpenAIClient = Nothing
            ' Setting DialogResult closes the modal dialog with OK.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ' On any failure the dialog stays open.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
