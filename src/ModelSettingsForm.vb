''' <summary>
''' A dialog that shows a model run's settings and writes the user's edits back into that run. The
''' constructor copies each run property into a matching control. The OK handler reads the same
''' controls back and pushes the values into the run through setters or properties, then marks the
''' run unsaved and raises its edited and user-action events. The cancel handler closes without
''' touching any run property. One browse handler serves both spectre pickers and fills the chosen
''' text box; OK later resolves that box's text to a database run ID.
''' </summary>
Friend Class ModelSettingsForm
	Inherits EditNonEntityInModelForm
	''' <summary>
	''' Set once in the constructor and read by the OK and browse handlers; OK writes every edited
	''' setting into this object.
	''' </summary>
	Private m_Run As Model ' the run to be edited
	
	Public Sub New(ByVal xRun As Model)
		
		MyBase.New()
        InitializeComponent()
        ' CancelButton gives the button DialogResult Cancel; start_cancel_Click closes the form itself.
        start_cancel.DialogResult = DialogResult.None
        FormTools.ApplyOSFont(Me)
        m_Run = xRun
		
		' start the form with the current (run) values of name and description
		start_name.Text = xRun.Name
		start_description.Text = xRun.Description
        ' With no spectre the text box stays empty, and OK then treats the empty text as "no
        ' spectre" and clears the ID.
        If xRun.HistoricalSpectre IsNot Nothing Then
            HistSpectreNameTextBox.Text = xRun.HistoricalSpectre.LongName
        End If
        If xRun.WellTestSpectre IsNot Nothing Then
            WellTestSpectreNameTextBox.Text = xRun.WellTestSpectre.LongName
        End If
        ' The control gets the run's time step set here, and OK copies the control's set back into
        ' the same m_Run.TimeSteps object with CopySettingTo.
        UcDateIntervalStep1.PopulateFromExistingSetOfTimeSpecifications(m_Run.TimeSteps)
        start_units.Text = xRun.Units
        If xRun.TrackOilAndGasComposition Then
            TrackCompositionCheck.CheckState = CheckState.Checked
        Else
            TrackCompositionCheck.CheckState = CheckState.Unchecked
        End If
        If xRun.UseProdPerCalDayInDeclineChart Then
            CalenderDayOption.Checked = True
        Else
            OperatingDayOption.Checked = True
        End If

        ' Two flags map onto three radio buttons. If exact dates are off, nextStepOption wins
        ' whatever UseReportStepsForNewWellsEtc holds; if they are on, the report flag picks the
        ' button, e.g. exact True and report False selects extraCalcStepsOption.
        If xRun.UseExactDatesForNewWellsEtc Then
            If xRun.UseReportStepsForNewWellsEtc Then
                extraReportStepsOption.Checked = True
            Else
                extraCalcStepsOption.Checked = True
            End If
        Else
            nextStepOption.Checked = True
        End If

        If xRun.UseCompressedProfiles Then
            CompressedOption.Checked = True
        Else
            UncompressedOption.Checked = True
        End If

        If xRun.AdjTableLinearInterpolationInLiquid Then
            LinearLiquidRateRadioButton.Checked = True
        Else
            LinearOilRateRadioButton.Checked = True
        End If

        ' The checkbox shows the inverse of the Disable flag, and OK inverts it again when saving.
        If xRun.DisableInteractiveDecline_b Then
            InteractiveB_checkbox.CheckState = CheckState.Unchecked
        Else
            InteractiveB_checkbox.CheckState = CheckState.Checked
        End If
        wellTestsCheckBox.Checked = xRun.ShowWellTestsInDeclineCharts
        tableRatesCheckBox.Checked = xRun.PrimaryWellControlIsAlwaysProdModelRates
        For Each xString In xRun.Currencies
            CurrencyUnitsComboBox.Items.Add(xString)
        Next
        CurrencyUnitsComboBox.SelectedItem = xRun.CurrencyString
        udfNameTextBox.Text = xRun.UdfName
        ' The combo shows the enum member name, because OK turns this text back into the enum with
        ' Enum.Parse.
        udfTypeComboBox.Text = xRun.UdfType.ToString

        ' Any solver value other than the two simplex members is shown as interior point.
        Select Case xRun.LinearSolver
            Case LinearSolvers.EvvezoSimplex
                EvvezoSimplexRadioButton.Checked = True
            Case LinearSolvers.HighsSimplex
                HighsSimplexRadioButton.Checked = True
            Case Else
                HighsInteriorPointRadioButton.Checked = True
        End Select

        ' The stored ratio is in field units and is converted to the run's display units here; OK
        ' converts back with the same quantity type and factors.
        GasToOilEquivalentTextBox.Text = xRun.ConvertFromFieldToGuiUnitsString(xRun.KscfGasPerBoe, PhysicalQuantityList.ftGOR, 1.0R, 1.0R)
        GasToOilEquivalentLabel.Text = xRun.Units_Label.GasToLiqRatio

        fMainForm.SetHelpTopicID(Me, 1046)
    End Sub
	
	
	''' <summary>
	''' Sets the same closing flag as OK before closing, but writes nothing to the run.
	''' </summary>
	Private Sub start_cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles start_cancel.Click
        Try
            IsClosingFromOkOrCancelButton = True
            Me.Close()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
	
	Private Sub start_ok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles start_ok.Click
        Try

            IsClosingFromOkOrCancelButton = True
            ' The wait cursor stays on while settings are applied, and it is reset to Default on
            ' both the success path and in Catch.
            Dim old_wait As System.Windows.Forms.Cursor = System.Windows.Forms.Cursors.WaitCursor
            SetMicePointers(old_wait)
            'changed 27.4.05 to use only value of start_name textbox on form
            Dim old_name As String = m_Run.Name
            Dim mystring As String
            If (m_Run.Name <> Trim(start_name.Text)) Then
                mystring = "Run renamed from " & old_name & " and run settings edited at " & TimeOfDay
            Else
                mystring = "Run settings edited at " & TimeOfDay
            End If
            m_Run.Name = start_name.Text
            m_Run.Description = start_description.Text

            'only do a new call to the database if the name has changed
            If m_Run.HistoricalSpectre Is Nothing OrElse m_Run.HistoricalSpectre.LongName <> HistSpectreNameTextBox.Text Then
                If HistSpectreNameTextBox.Text <> "" Then
                    Dim xDatabaseRun = m_Run.Database.DatabaseRunFromLongName(HistSpectreNameTextBox.Text, True)
                    m_Run.HistoricalSpectreID = xDatabaseRun.ID
                Else
                    m_Run.HistoricalSpectreID = ""
                End If
            End If
            If m_Run.WellTestSpectre Is Nothing OrElse m_Run.WellTestSpectre.LongName <> WellTestSpectreNameTextBox.Text Then
                If WellTestSpectreNameTextBox.Text <> "" Then
                    Dim xDatabaseRun = m_Run.Database.DatabaseRunFromLongName(WellTestSpectreNameTextBox.Text, True)
                    m_Run.WellTestSpectreID = xDatabaseRun.ID
                Else
                    m_Run.WellTestSpectreID = ""
                End If
            End If


            UcDateIntervalStep1.ActualSetOfTimespecification.CopySettingTo(m_Run.TimeSteps)
            If TrackCompositionCheck.CheckState = CheckState.Checked Then
                m_Run.SetTrackOilAndGasComposition(True)
            Else
                m_Run.SetTrackOilAndGasComposition(False)
            End If
            If CalenderDayOption.Checked Then
                m_Run.SetUseProdPerCalDayInDeclineChart(True)
            Else
                'setting just made false since we are no onger using the word productive 0=false
                m_Run.SetUseProdPerCalDayInDeclineChart(False)
            End If
            If LinearLiquidRateRadioButton.Checked Then
                m_Run.AdjTableLinearInterpolationInLiquid = True
            Else
                m_Run.AdjTableLinearInterpolationInLiquid = False
            End If
            If InteractiveB_checkbox.CheckState = CheckState.Checked Then
                m_Run.SetDisableInteractiveDecline_b(False)
            Else
                m_Run.SetDisableInteractiveDecline_b(True)
            End If

            ' When nextStepOption is chosen, UseReportStepsForNewWellsEtc keeps whatever value it
            ' had before.
            If nextStepOption.Checked Then
                m_Run.SetUseExactDatesForNewWellsEtc(False)
            Else
                m_Run.SetUseExactDatesForNewWellsEtc(True)
                If extraReportStepsOption.Checked Then
                    m_Run.UseReportStepsForNewWellsEtc = True
                Else
                    m_Run.UseReportStepsForNewWellsEtc = False
                End If
            End If

            If CompressedOption.Checked Then
                m_Run.UseCompressedProfiles = True
            Else
                m_Run.UseCompressedProfiles = False
            End If

            m_Run.SetShowWellTestsInDeclineCharts(wellTestsCheckBox.Checked)
            m_Run.PrimaryWellControlIsAlwaysProdModelRates = tableRatesCheckBox.Checked

            ' The currency setter runs only when the selected text differs from the stored string.
            If CurrencyUnitsComboBox.Text <> m_Run.CurrencyString Then
                Dim oldString As String = m_Run.CurrencyString
                m_Run.SetCurrencyString(CurrencyUnitsComboBox.Text)
            End If

            m_Run.UdfName = udfNameTextBox.Text
            ' Enum.Parse throws if the text is not a member name. The Catch then reports the error
            ' and the form stays open, while the assignments made above remain on the run.
            m_Run.UdfType = System.Enum.Parse(GetType(Model.UdfTypes), udfTypeComboBox.Text)

            If EvvezoSimplexRadioButton.Checked Then
                m_Run.LinearSolver = LinearSolvers.EvvezoSimplex
            ElseIf HighsSimplexRadioButton.Checked Then
                m_Run.LinearSolver = LinearSolvers.HighsSimplex
            Else
                m_Run.LinearSolver = LinearSolvers.HighsInteriorPoint
            End If

            ' This conversion runs before the unit system is switched below, so the typed value is
            ' read under the units the run had when OK was pressed.
            m_Run.KscfGasPerBoe = m_Run.ConvertFromGuiStringToFieldUnits(GasToOilEquivalentTextBox.Text, PhysicalQuantityList.ftGOR, 1.0R, 1.0R)

            ' Any text other than "Field", including empty text, selects metric units.
            If start_units.Text = "Field" Then
                m_Run.SetFieldUnits()
            Else
                m_Run.SetMetricUnits()
            End If

            ' The flag is set and the events are raised only after every property is assigned, so
            ' listeners see the final values.
            m_Run.ChangesMadeButNotSaved = True 'now changing run properties marks the run as not saved as it is potentially changed
            m_Run.RaiseModelPropertiesEdited(New FutureEventArgs(m_Run))
            m_Run.RaiseUserActionCompletedEvent(Me)
            old_wait = System.Windows.Forms.Cursors.Default
            SetMicePointers(old_wait)
            Me.Close()

        Catch ex As Exception
            ' Close is skipped on failure, so the dialog remains open with the user's entries
            ' after the error is shown.
            SetMicePointers(System.Windows.Forms.Cursors.Default)
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
	
    ''' <summary>
    ''' One handler serves both browse buttons. The target text box defaults to the historical one
    ''' and switches to the well test box when that button sent the click.
    ''' </summary>
    Private Sub HistSpectreBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WellTestSpectreBrowseButton.Click, HistSpectreBrowseButton.Click
        Try
            Dim xText As TextBox = HistSpectreNameTextBox
            If sender Is WellTestSpectreBrowseButton Then
                xText = WellTestSpectreNameTextBox
            End If
            ShowOpenRunDialog(xText, m_Run.Database.Address, FUTUREDatabase.RecentFolderTypes.LoadHistoricalSpectre, FUTURE.EvvezoBrowser.TypesToOpen.Spectres, False)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the form within the visible screen area when it loads.
    ''' </summary>
    Private Sub RunSettingsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormTools.ConstrainSizeToVisibleScreenArea(Me)
    End Sub
End Class
