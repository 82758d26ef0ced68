''' <summary>
''' Collects the settings for one model run (description, forecast start and end dates, where
''' forecast output goes and, optionally, a target database and new name), then saves the model and
''' calculates it. The constructor stores the model and prefills the browse controls. Load copies
''' the model's values into the controls and may offer to align the start date with the end of the
''' well historical data. Choosing a database points the model browse control at it, and OK
''' validates the input, writes the controls back to the model, saves it and runs the calculation.
''' Every handler shares the model reference, which is cleared when the form closes.
''' </summary>
Friend Class finalform
    Inherits FutureBaseModalForm
    Private WithEvents m_Run As Model
    ''' <summary>
    ''' Set only by DatabaseBrowseControl_EntryChanged; while it is Nothing, OK passes an empty
    ''' address to the save and leaves the model's folder and name unchanged.
    ''' </summary>
    Private targetDB As FUTUREDatabase
    ''' <summary>
    ''' The parameterless constructor runs first so the controls exist before they are initialized;
    ''' a null model is rejected before any control is touched.
    ''' </summary>
    Public Sub New(ByVal modelToCalculate As Model)
        Me.New()
        If (modelToCalculate IsNot Nothing) Then
            m_Run = modelToCalculate
        Else
            Throw New FUTUREException("Model to calculate was not specified.")
        End If

        DatabaseBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        ModelBrowseControl.Initialize(ftrBrowserMode.SaveAs, "", FUTUREDatabase.RecentFolderTypes.SaveRun, EvvezoBrowser.TypesToOpen.All, False)

        ' Reference comparison: only a model that already belongs to a different database gets its
        ' address and long name prefilled; otherwise the name box stays disabled until a database
        ' is chosen.
        If (m_Run.Database IsNot FutureApp.DBForNewRuns) Then
            DatabaseBrowseControl.Text = m_Run.Database.Address
            ModelBrowseControl.Text = m_Run.LongName
        Else
            ModelBrowseControl.Enabled = False
        End If
    End Sub

    Public Sub New()
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
    End Sub

    Private Sub final_ok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles final_ok.Click
        Try
            ' Equal dates are rejected too; the exception goes to the Catch below, which closes
            ' the form and reports it, so no save or calculation happens.
            If EndDateTimePicker.Value <= StartDateTimePicker.Value Then
                Throw New FUTUREException("The End Date must be later than the Start Date")
            End If

            If m_Run.TrackOilAndGasComposition Then
                Dim gasReservoirsWithWrongOrNoComps As String = ""
                ' Each reservoir is named at most once: Exit For leaves its scenario loop at the
                ' first scenario whose gas specific gravity and oil composition both have zero as
                ' their first element.
                For Each reservoir As Reservoir In m_Run.Reservoirs
                    For Each resProperty As ReservoirProperties In reservoir.ScenarioEntities
                        If (resProperty.GasComposition.SpecificGravity(0) = 0) And (resProperty.OilComposition(0) = 0) Then
                            gasReservoirsWithWrongOrNoComps &= reservoir.Name & vbCr
                            Exit For
                        End If
                    Next
                Next

                If gasReservoirsWithWrongOrNoComps <> "" Then
                    ' Only an explicit No cancels the dialog; any other answer carries on with the
                    ' run.
                    Select Case EvvezoTaskDialog.EvvezoMsgBox("The following reservoirs (and possibly some others) appear to have no oil and gas composition data. Do you wish to continue with the calculations?" & vbCr & vbCr & gasReservoirsWithWrongOrNoComps, MsgBoxStyle.YesNo, "Evvezo FUTURES")
                        Case MsgBoxResult.No
                            Cursor.Current = Cursors.Default
                            DialogResult = System.Windows.Forms.DialogResult.Cancel
                            Close()
                            Return
                    End Select
                End If
            End If

            ' Both buttons are disabled and the form hidden before the save and calculation, so a
            ' second click cannot start another run while the main form is in front.
            final_ok.Enabled = False
            final_cancel.Enabled = False
            Me.Hide()
            fMainForm.BringToFront()
            Cursor.Current = Cursors.WaitCursor
            Dim targetDBAddress As String = ""
            ' The long name in the model box gives both the folder, looked up in the chosen
            ' database, and the short name; a blank box keeps the model's current folder and name.
            If targetDB IsNot Nothing Then
                targetDBAddress = targetDB.Address
                If Not String.IsNullOrWhiteSpace(ModelBrowseControl.Text) Then
                    m_Run.FolderID = targetDB.DatabaseFolderFromLongNameOfItemWithin(ModelBrowseControl.Text).ID
                    m_Run.Name = DatabaseItem.ShortNameFromLongNameString(ModelBrowseControl.Text)
                End If
            End If

            m_Run.Description = final_description.Text
            m_Run.TimeSteps.StartDate = StartDateTimePicker.Value
            m_Run.TimeSteps.EndDate = EndDateTimePicker.Value
            ' If neither of the first two buttons is checked, output goes to both database and
            ' memory.
            If OnlyToMemoryRadioButton.Checked Then
                m_Run.ForecastOutputOption = Model.ForecastOutputOptions.OnlyToMemory
            ElseIf OnlyToDatabaseRadioButton.Checked Then
                m_Run.ForecastOutputOption = Model.ForecastOutputOptions.OnlyToDatabase
            Else
                m_Run.ForecastOutputOption = Model.ForecastOutputOptions.ToDatabaseAndMemory
            End If
            fMainForm.RaiseModelChanged(New FutureEventArgs(m_Run, "StartDate"))
            m_Run.RaiseUserActionCompletedEvent(Me)
            ' A failed save cancels the dialog and skips the calculation entirely.
            If Not (m_Run.FileSaveFromGUI(False, False, targetDBAddress)) Then
                Cursor.Current = Cursors.Default
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
                Return
            End If
        Catch ex As Exception
            ' The form is closed before the error is reported.
            Me.Close()
            ErrorsFromGUI(True, ex, "", Nothing)
            Return
        End Try

        Try
            Cursor.Current = Cursors.WaitCursor
            m_Run.ExecuteSpreadsheetExportsFlag = SpreadsheetExportsCheckBox.Checked
            m_Run.IsReportingDiagnostics = ReportDiagnosticsCheckBox.Checked
            Dim dateofLastComputation As Date = m_Run.DateOfLastComputation
            ' The calculation is given the model's own date of last computation, read just before
            ' the call.
            m_Run.Calculate(dateofLastComputation)
            DialogResult = System.Windows.Forms.DialogResult.OK

        Catch ex As Exception
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            ErrorsFromGUI(True, ex, "", Nothing)
            Return

        Finally
            ' The Finally also runs after the Catch's Return, so the form is closed on success and
            ' on failure; the inner Try repeats Close if resetting the cursor or the first Close
            ' throws.
            Try
                Cursor.Current = Cursors.Default
                Close()
            Catch ex As Exception
                Me.Close()
            End Try
        End Try
    End Sub
    Private Sub finalform_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Releasing the reference also detaches the WithEvents handlers from the model.
        m_Run = Nothing
    End Sub
    Private Sub finalform_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            final_description.Text = m_Run.Description
            StartDateTimePicker.Value = m_Run.StartDate
            EndDateTimePicker.Value = m_Run.EndDate

            Select Case m_Run.ForecastOutputOption
                Case Model.ForecastOutputOptions.ToDatabaseAndMemory
                    ToDatabaseAndMemoryRadioButton.Checked = True
                Case Model.ForecastOutputOptions.OnlyToDatabase
                    OnlyToDatabaseRadioButton.Checked = True
                Case Model.ForecastOutputOptions.OnlyToMemory
                    OnlyToMemoryRadioButton.Checked = True
            End Select
            ' The flag is set before the historical data is read, so the check runs at most once
            ' per model even if reading fails; it runs only when historical data is present.
            If Not (m_Run.HistoricalSpectre Is Nothing) And Not m_Run.HasHadComparisonCheckOnStartDateAndEndOfHistoricalData Then
                'Now we need to check that the DefaultStartDate is later than the last date of historical production data and, if not, to warn
                'the user of any *gap* or overlap, and to allow them the option of switching to the end of the historical data automatically.

                SetMicePointers(Cursors.WaitCursor)
                fMainForm.UpdateStatusBarText("Reading well historicals")
                m_Run.HasHadComparisonCheckOnStartDateAndEndOfHistoricalData = True

                ' Starting at Date.MinValue lets the first profile's date win; with no well
                ' segments it stays MinValue, which is never within 366 days of the start, so
                ' neither prompt appears.
                Dim dateOfLastHistoricalProductionData As Date = Date.MinValue
                For Each reservoir As Reservoir In m_Run.Reservoirs
                    For Each wellSegment As Well In reservoir.WellSegments
                        Dim wsProductionProfile As DatabaseProductionProfile = wellSegment.HistoricalProductionProfile
                        'The last segment to start is not necessarily the most recent one, so all of them are checked.
                        If wsProductionProfile.DateOfLastProductionOrInjectionData > dateOfLastHistoricalProductionData Then
                            dateOfLastHistoricalProductionData = wsProductionProfile.DateOfLastProductionOrInjectionData
                        End If
                    Next
                Next
                fMainForm.UpdateStatusBarText("Ready")
                SetMicePointers(Cursors.Default)

                ' If the history ends after the start date, the user is offered to move the start
                ' forward. If it ends 200 days before the start, the gap prompt offers to move it
                ' back. At 400 days there is no prompt. Either answer changes only the picker; the
                ' model gets the date on OK.
                If dateOfLastHistoricalProductionData > m_Run.StartDate Then
                    If Windows.Forms.DialogResult.Yes = EvvezoTaskDialog.EvvezoMessageBox.Show("There is an overlap between the historical data and the Forecast period. Do you want to move the run start date from " & CStr(m_Run.StartDate) & " forward to " & CStr(dateOfLastHistoricalProductionData) & " (the end of the historical production data)?", "OVERLAP between forecast and historical data", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                        StartDateTimePicker.Value = dateOfLastHistoricalProductionData
                    End If
                ElseIf dateOfLastHistoricalProductionData < m_Run.StartDate And (m_Run.StartDate - dateOfLastHistoricalProductionData).TotalDays < 366 Then
                    If Windows.Forms.DialogResult.Yes = EvvezoTaskDialog.EvvezoMessageBox.Show("There is a gap between the end of the historical data and the Forecast start date. Do you want to move the run start date from " & CStr(m_Run.StartDate) & " back to " & CStr(dateOfLastHistoricalProductionData) & " (the end of the historical production data)?", "GAP between forecast and historical data", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) Then
                        StartDateTimePicker.Value = dateOfLastHistoricalProductionData
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DatabaseBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DatabaseBrowseControl.EntryChanged
        Try
            ' An address that resolves to no database disables the model name box, and so does an
            ' exception while resolving it.
            targetDB = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
            If targetDB IsNot Nothing Then
                ModelBrowseControl.Enabled = True
                ModelBrowseControl.SetDatabase(targetDB)
            Else
                ModelBrowseControl.Enabled = False
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            ModelBrowseControl.Enabled = False
        End Try
    End Sub

End Class
