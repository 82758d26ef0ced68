' Pushes the user's edits on the well editing form into the well segment's data objects as each
' control is validated, clicked or changed, instead of copying everything in one pass. For the gas
' and water-cut decline models, the two writer methods read the rate or cut text, the
' UR-or-decline text and the prediction-start option. They then call the decline model's setters,
' so the radio-button handlers must store the new option before calling the writer. Each handler
' first skips work while m_ReadingFormDataFromEntity or m_Initialising is set. It then calls
' RaiseUserActionCompletionEvents on success, or ErrorsFromGUI followed by
' RaiseUserActionCompletionEvents_WithExceptionHandling on failure.
Option Strict Off
Option Explicit On
Imports FutureDataTransferObjects
Imports FUTUREApplication
Imports System.ComponentModel

Partial Friend Class EditWellForm
	Inherits EditRunEntityForm

    ''' <summary>
    ''' Writes the gas-rate decline inputs into GasDeclineModel: a start rate always, plus either a
    ''' decline slope or a UR depending on the model's UserInputsDeclineRateNotUR flag. Called from
    ''' the gas text box's Validating handler and after a gas prediction-start option changes, so it
    ''' must read PredictionStartOption only after that option has been stored.
    ''' </summary>
    Private Sub WriteGasRateURandPredictionStartToDeclineModel()
        ' The GUI text is converted to field units and then divided by the production model's
        ' operating-day-to-chart factor, so the rate is on the same basis as the decline model's
        ' cutoff it is compared with next.
        Dim RateStart As Double = ConvertFromGuiStringToFieldUnits(GasRateAtDeclineStartTextBox.Text, PhysicalQuantityList.GasMolarRate, 1000.0, 1.0) _
                / DataWellSegment.ProductionModel.FactorToConvertFromOperatingDayRateToChartRate
        With DataWellSegment.ProductionModel.GasDeclineModel
            ' The start rate must sit strictly above the cutoff: with CutOff 100 and an entered
            ' 50, the else branch makes RateStart 101.
            If RateStart > .CutOff Then
                RateStart = RateStart
            Else
                RateStart = .CutOff + 1.0
            End If
            ' A final guard keeps the rate positive even when the cutoff itself is negative;
            ' CutOff -5 with an entered -10 gives -4, which this line turns into 1.0.
            If RateStart <= 0.0 Then RateStart = 1.0
        End With
        If GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR Then
            ' The box holds a slope that is divided by 365.25, so 36.525 typed in becomes 0.1
            ' before it reaches the model.
            Dim SlopeInLiquidRate As Double = CDbl(urOrDeclineGasRateTextBox.Text) / 365.25
            With DataWellSegment.ProductionModel.GasDeclineModel
                Dim Qstart As Double
                ' The cumulative the slope is anchored to is either the cum at plateau end or the
                ' segment's total gas minus lift gas at prediction start, chosen by a user
                ' setting.
                If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                    Qstart = .CumHydrocarbonAtPlateauEnd
                Else
                    Qstart = (GUIWellSegment.CumTotalGasAtPredStart - GUIWellSegment.CumLiftGasAtPredStart)
                End If
                Dim Create_Stream As Double
                ' For a user-specified start the anchor cum is reused as the stream point; for any
                ' honour-last option both the start rate and the stream point are taken from the
                ' point the prediction start honours, overriding the clamped rate above.
                If .PredictionStartOption = ParameterSpecification.UserSpecified Then
                    Create_Stream = Qstart
                Else
                    'if we honour a Last Data Point option, use the point from which we need to back extrapolate
                    RateStart = .dQ_dXatPointThatPredictionStartHonours
                    Create_Stream = .CumHydrocarbonAtPointThatPredictionStartHonours
                End If
                ' Slope, anchor cum, start rate and stream point are passed together, so all four
                ' must be final before this single call.
                .SetParametersFrom_D_and_dQ_dX(SlopeInLiquidRate, Qstart, RateStart, Create_Stream)
            End With
        Else 'decline rate not specified so just UR and predstart options to be handled
            ' The UR box is scaled by 1,000,000 before unit conversion, so 2.5 typed in becomes
            ' 2,500,000 and is then round-tripped through a string into field units.
            Dim URofFUT As Double = ftCDbl(urOrDeclineGasRateTextBox.Text) * 1000000.0
            Dim URofFUT_fieldunits = ConvertFromGuiStringToFieldUnits(CStr(URofFUT), PhysicalQuantityList.GasMolarVolume, 1000.0, 1.0)

            'If UR is less than cum at prediction start then put URand predStart as per cum up to non-ft rate start
            If URofFUT_fieldunits <= DataWellSegment.CumProdGasAtPredStart() Then
                EvvezoTaskDialog.EvvezoMsgBox("UR cannot be less than the cumulative gas at prediction start (under Basic Well Data tab)", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                ' After the warning the UR is raised just above the cum at prediction start rather
                ' than rejected: a cum of 1000 gives 1000 × 1.01 + 1 = 1011.
                URofFUT_fieldunits = DataWellSegment.CumProdGasAtPredStart() * 1.01 + 1.0
            End If

            Dim CutOffVal As Double                        'determine cutoff to use
            Dim WithoutCutoff As Boolean
            ' The no-cutoff radio button decides both which cutoff value the UR is paired with and
            ' which maintain mode is used later in the honour-last branch.
            If NoCutOffsOption_GasRate.Checked Then WithoutCutOff = True Else WithoutCutOff = False
            With DataWellSegment.ProductionModel.GasDeclineModel
                If WithoutCutOff Then
                    CutOffVal = .CutOffForTechnicalUR
                Else
                    CutOffVal = .CutOff
                End If

                ' Only a user-specified start uses the entered rate; every other start option
                ' keeps the rate the model derives from its honoured point and only resets the UR.
                Select Case .PredictionStartOption
                    Case ParameterSpecification.UserSpecified
                        ' On the plateau setting the rate is written as the plateau dQ/dX before
                        ' the UR, since SetURwithCutOff follows it; otherwise the plateau rate and
                        ' technical UR are solved from the prediction-start point and the UR with
                        ' the chosen cutoff.
                        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                            .dQ_dX_OnPlateau = RateStart
                            .SetURwithCutOff(URofFUT_fieldunits, CutOffVal)
                        Else
                            'we would want to back extrapolate from this point
                            .Set_Plateau_dQ_dXandTechURFromTwoPointsIn_Q_and_dQ_dX(.CumHydrocarbonAtPredictionStart, RateStart,
                                                                            URofFUT_fieldunits, CutOffVal)
                        End If
                    Case Else
                        'here we are going to maintain an honour last historical
                        'or honour last point option so we would want to maintain the forward extrapolate established by the decline
                        .SetURwithCutOff(URofFUT_fieldunits, CutOffVal)
                        ' The maintain mode mirrors the cutoff choice made above, so the rate
                        ' recomputed for the honoured point keeps whichever UR was just set.
                        If WithoutCutOff Then
                            .Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                        Else
                            .Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainURwithCutOff)
                        End If
                End Select
            End With
        End If
    End Sub


    ''' <summary>
    ''' Writes the water-cut side of the oil/water decline model from the cut start box and the
    ''' UR-or-decline cut box, following the same two branches as the gas writer. Values held by
    ''' MaintainingLiquidAndGorTrendStrings are captured before any change and written back at the
    ''' end.
    ''' </summary>
    Private Sub WriteCutURandPredictionStartToDeclineModel()
        'this sub writes what is in the GUI dealing with Cut (and Cgr & Wgr when using decline model)

        Dim CutOffVal As Double                        'determine cutoff to use
        Dim WithoutCutOff As Boolean
        Dim CutAtStart As Double
        ' Constructed with this form before CutModel is touched; RestoreValues is called only
        ' after every change in this method has been made.
        Dim Restore_WGR_CGR_Gradients As New MaintainingLiquidAndGorTrendStrings(Me)
        If NoCutOffsOption_Cut.Checked Then WithoutCutOff = True Else WithoutCutOff = False
        With DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
            If WithoutCutOff Then
                CutOffVal = .CutOffForTechnicalUR
            Else
                CutOffVal = .CutOff
            End If

            ' The box value is subtracted from 1 before use, so 0.3 entered becomes 0.7.
            CutAtStart = 1.0 - ftCDbl(WcAtStartTextBox.Text)

            ' Three clamps run in order: below the cutoff it becomes cutoff + 0.01, then
            ' non-positive becomes 0.01, then anything above 1 becomes 1. With CutOff 0.05 and
            ' 0.98 entered, 0.02 becomes 0.06.
            If CutAtStart < .CutOff Then CutAtStart = .CutOff + 0.01
            If CutAtStart <= 0.0 Then CutAtStart = 0.01
            If CutAtStart > 1.0 Then CutAtStart = 1.0

        End With

        If GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR Then
            ' The slope text is converted with scale factors of 0.000001, unlike the gas slope,
            ' which is divided by 365.25 without unit conversion.
            Dim SlopeInInverseRate As Double = ConvertFromGuiStringToFieldUnits(urOrDeclineCutTextBox.Text, PhysicalQuantityList.InverseVolumetricRate, 0.000001, 0.000001)
            With DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
                Dim Qstart As Double
                If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                    Qstart = .CumHydrocarbonAtPlateauEnd
                Else
                    ' Outside the plateau setting, the anchor for the cut slope is the oil cum at
                    ' prediction start, not a gas cum.
                    Qstart = GUIWellSegment.CumOilAtPredStart
                End If
                Dim Create_Stream As Double
                If .PredictionStartOption = ParameterSpecification.UserSpecified Then
                    Create_Stream = Qstart
                Else
                    'if we honour a Last Data Point option, use the point from which we need to back extrapolate
                    CutAtStart = .dQ_dXatPointThatPredictionStartHonours
                    Create_Stream = .CumHydrocarbonAtPointThatPredictionStartHonours
                End If
                ' For any honour-last option CutAtStart has just been replaced by the honoured
                ' point's dQ/dX, so the clamped value from the box is used only for a
                ' user-specified start.
                .SetParametersFrom_D_and_dQ_dX(SlopeInInverseRate, Qstart, CutAtStart, Create_Stream)
            End With
        Else
            ' Oil UR is converted as a volume with both scale factors 1,000,000, with no separate
            ' pre-multiplication as in the gas branch.
            Dim OilURescm_fieldunits = ConvertFromGuiStringToFieldUnits(urOrDeclineCutTextBox.Text, PhysicalQuantityList.Volume, 1000000.0, 1000000.0)

            'If oil UR is less than cum at prediction start then put URand predStart as per cum up to non-ft rate start
            If OilURescm_fieldunits <= GUIWellSegment.CumOilAtPredStart Then
                EvvezoTaskDialog.EvvezoMsgBox("UR cannot be less than the cumulative oil at prediction start (under Basic Well Data tab)", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                ' Same lift as for gas: an oil cum of 500 at prediction start gives a UR of 500 ×
                ' 1.01 + 1 = 506.
                OilURescm_fieldunits = GUIWellSegment.CumOilAtPredStart * 1.01 + 1.0
            End If

            'here UR and prediction start are specified but cut rate is not
            With DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
                ' The CutModel branches match the gas writer case for case, using CutAtStart in
                ' place of the gas rate and the cutoff chosen from NoCutOffsOption_Cut.
                Select Case .PredictionStartOption
                    Case ParameterSpecification.UserSpecified
                        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                            .dQ_dX_OnPlateau = CutAtStart
                            .SetURwithCutOff(OilURescm_fieldunits, CutOffVal)
                        Else
                            'we would want to back extrapolate from this point
                            .Set_Plateau_dQ_dXandTechURFromTwoPointsIn_Q_and_dQ_dX(
                                    .CumHydrocarbonAtPredictionStart, CutAtStart, OilURescm_fieldunits, CutOffVal)
                        End If
                    Case Else
                        'here we are going to maintain an honour last historical or honour last point option
                        'so we would want to maintain the forward extrapolate established by the decline
                        .SetURwithCutOff(OilURescm_fieldunits, CutOffVal)
                        If WithoutCutOff Then
                            .Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                        Else
                            .Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainURwithCutOff)
                        End If

                End Select
            End With
        End If
        ' The captured values are written back only after all CutModel setters have run.
        Restore_WGR_CGR_Gradients.RestoreValues()
        Restore_WGR_CGR_Gradients = Nothing
    End Sub

    ''' <summary>
    ''' Both UR-or-decline text boxes share this handler; the sender decides whether the oil or the
    ''' gas writer runs, so a new box added to the Handles list would fall into the gas branch.
    ''' </summary>
    Private Sub urRateTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles urOrDeclineRateTextBox.Validating, _
	urOrDeclineGasRateTextBox.Validating
        ' //new code to write things to decline model in GUI

        Try

            If eventSender Is urOrDeclineRateTextBox Then
                WriteOilRateURandPredictionStartToDeclineModel()
            Else
                WriteGasRateURandPredictionStartToDeclineModel()
            End If

            ' Completion events are raised only after the writer succeeds; a failure reports the
            ' error and raises the exception-handling variant instead.
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the checkbox onto the segment's node state, taking the parent's state into account when
    ''' the box is not unchecked.
    ''' </summary>
    Private Sub wf1_activecheck_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles wf1_activecheck.CheckStateChanged

        Try
            ' Skipped while the form is loading or being filled from the entity, so programmatic
            ' check changes do not overwrite the stored status.
            If m_ReadingFormDataFromEntity Or m_Initialising Then Exit Sub
            If wf1_activecheck.CheckState = System.Windows.Forms.CheckState.Unchecked Then 'checked is user disabled whether or not parent is disabled
                DataWellSegment.Status = NodeStates.Disabled
            Else
                ' Any parent status of 1 or below leaves this segment as AncestorDisabled instead
                ' of Enabled.
                If DataWellSegment.ParentNodeProperties.Status <= 1 Then
                    'parent is disabled so this is AncestorDisabled
                    DataWellSegment.Status = NodeStates.AncestorDisabled
                Else
                    DataWellSegment.Status = NodeStates.Enabled
                End If
            End If


            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub wf1_name_Validating(sender As Object, e As CancelEventArgs) Handles wf1_name.Validating

        Try
            ' Leading and trailing spaces are ignored when deciding whether the name changed, so
            ' an unchanged name raises no events.
            If Trim(wf1_name.Text) = GUIWellSegment.Name Then Exit Sub
            GUIWellSegment.Name = wf1_name.Text
            ' All five chart forms are handed the segment again through SetModelEntity after the
            ' rename.
            CType(m_RateChartForm, InteractiveChartForm).SetModelEntity(GUIWellSegment)
            CType(m_PZChartForm, InteractiveChartForm).SetModelEntity(GUIWellSegment)
            CType(m_OilRateCumChartForm, InteractiveChartForm).SetModelEntity(GUIWellSegment)
            CType(m_WcCumChartForm, InteractiveChartForm).SetModelEntity(GUIWellSegment)
            CType(m_FGLRChartForm, InteractiveChartForm).SetModelEntity(GUIWellSegment)

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Writes no values, because each control writes its own value as it changes; it only warns
    ''' when a non-adjustable table model lacks a run ID or an entity name.
    ''' </summary>
    Friend Overrides Sub WriteFormDataToEntity()
        With DataWellSegment
            ' The VB Or and And here evaluate both sides, so TableFromProfile is read whenever
            ' this condition runs.
            If .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table _
                            And Not .ProductionModel.TableIsAdjustable Then
                If (.ProductionModel.TableFromProfile.EntityName = "" Or .ProductionModel.TableFromProfile.RunID = "") Then
                    'this type of message is ok because will not abort any collection activities
                    EvvezoTaskDialog.EvvezoMsgBox("Table run and entity name not properly specified for Well '" & MyModelEntity.Name &
                            "' in Scenario '" & DataWellSegment.ParentScenario.ScenarioName & "'.",
                            MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                End If
            End If
        End With

    End Sub

    Private Sub wf1_par_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles wf1_par.SelectedIndexChanged

        Try
            If (m_ReadingFormDataFromEntity) Or m_Initialising Then Exit Sub

            ' The new parent is found by the combo's text; the network suitability check runs
            ' afterwards so it sees the new parent.
            GUIWellSegment.ParentNode = GUIWellSegment.ParentModel.NodeFoundFromName(wf1_par.Text, False, True)
            GUIWellSegment.EnsureProductionModelsAreSuitableForNetwork()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves the five production-model radio buttons; each sender maps to exactly one
    ''' ProductionModelTypes value.
    ''' </summary>
    Private Sub ProductionModelClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles wf2_opt_decline.Click,
        wf2_opt_table.Click, wf2_opt_gas.Click, wf2_opt_res.Click, ConstantPIOption.Click

        Try

            If m_ReadingFormDataFromEntity Or m_Initialising Then Exit Sub
            ' Click can also arrive for a button that is not checked, and such calls are ignored.
            If Not CType(eventSender, System.Windows.Forms.RadioButton).Checked Then Exit Sub
            If eventSender Is wf2_opt_decline Then
                DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline
            End If
            If eventSender Is wf2_opt_gas Then
                DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly
            End If
            If eventSender Is wf2_opt_res Then
                DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Reservoir
            End If
            If eventSender Is wf2_opt_table Then
                DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table
            End If
            If eventSender Is ConstantPIOption Then
                DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.ConstantPI
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub tableBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tableBrowse.Click

        Try
            ' Fills tableRunNameBox from the browse dialog; the TextChanged handler below then
            ' does the follow-up work.
            ShowOpenRunDialog(tableRunNameBox, MyModelEntity.ParentModel.Database.Address, FUTUREDatabase.RecentFolderTypes.OpenSpectre, EvvezoBrowser.TypesToOpen.Spectres, False)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the entity list for the newly chosen run and picks an entity name for the table
    ''' profile.
    ''' </summary>
    Private Sub tableRunNameBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tableRunNameBox.TextChanged

        Try
            If (m_ReadingFormDataFromEntity) Or m_Initialising Then Exit Sub
            Dim CurrentName As String = Trim(tableEntityNameCombo.Text) ' the existing name, to be used if the new run also has a thing of that name
            ' An empty run name clears the list instead of querying the database.
            If Len(tableRunNameBox.Text) > 0 Then
                FillEntityNameComboBox(MyModelEntity.ParentModel.Database.Address, tableEntityNameCombo.Items, tableRunNameBox.Text)
            Else
                tableEntityNameCombo.Items.Clear()
            End If
            DataWellSegment.ProductionModel.TableFromProfile.SpecifyRunFromLongName(tableRunNameBox.Text)
            ' Preference order: the previously shown entity if the new run still has it, then an
            ' entity named like this well, otherwise blank. Only the first two raise completion
            ' events.
            If CurrentName <> "" And tableEntityNameCombo.Items.Contains(CurrentName) Then
                tableEntityNameCombo.Text = CurrentName
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            ElseIf tableEntityNameCombo.Items.Contains(GUIWellSegment.Name) Then
                ' if the run has a thing the name of this then choose that as the initial value
                tableEntityNameCombo.Text = GUIWellSegment.Name
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            Else
                tableEntityNameCombo.Text = ""
                ' The stored entity name is cleared too, so the model does not keep a name the new
                ' run may not contain.
                DataWellSegment.ProductionModel.TableFromProfile.EntityName = ""
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            tableEntityNameCombo.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Shows the profiles of the chosen run and entity in a modal chart window.
    ''' </summary>
    Private Sub viewChartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewChartButton.Click

        Dim ChartForm As New frmFutureProfileChart
        ChartForm.SingleTypeOfEntities = GetType(Well)
        Dim Db As FUTUREDatabase = MyModelEntity.ParentModel.Database

        Try
            Dim Run As DatabaseRun = MyModelEntity.ParentModel.Database.DatabaseRunFromLongName(tableRunNameBox.Text, True)
            ' The dialog opens only if AddProfilesForOneEntity returns True; either way the form
            ' is disposed afterwards.
            If ChartForm.AddProfilesForOneEntity(Run, tableEntityNameCombo.Text) Then
                ' Only when charts could be retrieved successfully, should the chart window be displayed
                ChartForm.ShowAsModalDialog(fMainForm)
            End If
            ChartForm.Dispose()
            ChartForm = Nothing
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            ' On failure the chart form is disposed here, since the dispose in the Try block is
            ' skipped.
            If ChartForm IsNot Nothing Then ChartForm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Four FGLR boxes share this handler, and the sender picks the FGLRmodel property to set.
    ''' </summary>
    Private Sub FGLRboxes_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles wf1_freeglr.Validating, _
                    wf1_gasbreakthrough.Validating, gasBreakStartTextBox.Validating, equilFGLRbox.Validating

        Try
            If (m_ReadingFormDataFromEntity) Or m_Initialising Then Exit Sub
            ' The sender is cast to TextBox, so only text boxes can be added to this Handles list.
            Dim TextStr = CType(sender, System.Windows.Forms.TextBox).Text
            With DataWellSegment.ProductionModel.FGLRmodel
                If sender Is wf1_freeglr Then
                    .InitialFGLR = ConvertFromGuiStringToFieldUnits(TextStr, PhysicalQuantityList.GasLiquidMolarRatio, 1.0, 1.0)
                End If
                If sender Is equilFGLRbox Then
                    .EquilibriumFGLR = ConvertFromGuiStringToFieldUnits(TextStr, PhysicalQuantityList.GasLiquidMolarRatio, 1.0, 1.0)
                End If
                If sender Is gasBreakStartTextBox Then
                    ' Breakthrough start and half-life are volumes scaled by 1,000,000, while the
                    ' two FGLR ratios use factors of 1.0.
                    .GasBreakThroughStart = ConvertFromGuiStringToFieldUnits(TextStr, PhysicalQuantityList.Volume, 1000000.0, 1000000.0)
                End If
                If sender Is wf1_gasbreakthrough Then
                    .GasBreakThroughHalfLife = ConvertFromGuiStringToFieldUnits(TextStr, PhysicalQuantityList.Volume, 1000000.0, 1000000.0)
                End If
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub wf1_res_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wf1_res.SelectedIndexChanged

        Try
            If (m_ReadingFormDataFromEntity) Or m_Initialising Then Exit Sub
            Dim R As Reservoir = GUIWellSegment.ParentModel.ReservoirFoundFromName(wf1_res.Text, True)
            ' The chosen reservoir becomes the model's active reservoir as well as this segment's
            ' parent.
            MyModelEntity.ParentModel.ActiveReservoir = R
            GUIWellSegment.ParentReservoir = R
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the planned-change table for this well's planned changes only.
    ''' </summary>
    Private Sub ShowPlannedChangesButton_Click(sender As Object, e As EventArgs) Handles ShowPlannedChangesButton.Click
        Try
            Dim Form As New TableEditPlannedChangeForm(MyModelEntity.ParentModel)
            ' Entities added in the dialog get their initial parameters from
            ' SetNodeToModifyToThisNode, and the name column is locked below so rows cannot be
            ' pointed at another node.
            Form.SetInitialParametersForAddedEntity = AddressOf SetNodeToModifyToThisNode
            ' The collection is emptied before this well's changes are added, so the grid shows
            ' nothing else.
            Form.EntitiesCollection.Clear()
            Form.EntitiesCollection.AddRange(GUIWellSegment.PlannedChanges)
            Form.DGVEditTable.Columns("EntityForModificationName").ReadOnly = True
            Form.ShowDialog(fMainForm)
            Form.Close()
            Form.Dispose()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub wf1_uptime_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles wf1_uptime.Validating

        ' Uptime held in the well (as exception) but displayed in the datanode collected from the well.
        Try
            If (m_ReadingFormDataFromEntity) Or m_Initialising Then Exit Sub
            ' Non-numeric text is ignored and leaves the old uptime, yet completion events are
            ' still raised.
            If IsNumeric(wf1_uptime.Text) Then
                DataWellSegment.UptimeFactor = CDbl(wf1_uptime.Text)
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a reservoir through the main form and makes it this segment's parent.
    ''' </summary>
    Private Sub AddReservoirButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddReservoirButton.Click

        ' This Sub Adds a reservoir
        Try
            Dim ReservoirAdded As Reservoir = fMainForm.GUIAddNewEntity(GetType(Reservoir), MyModelEntity.ParentModel, True)
            ' If user cancels Add for Connection Form it returns Nothing
            If Not ReservoirAdded Is Nothing Then
                ' The combo is rebuilt before the parent is assigned, so the new reservoir is in
                ' its list.
                If Not ReservoirAdded.IsDeleted Then
                    SetUpReservoirComboBox()
                    GUIWellSegment.ParentReservoir = ReservoirAdded
                End If
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the selected gas prediction-start option and then rewrites the gas decline inputs,
    ''' since the writer branches on that option.
    ''' </summary>
    Private Sub GasRateStartOptions_CheckedChanged(sender As Object, e As System.EventArgs) Handles _
                                    GasRateStartHonorLastHistorical.CheckedChanged, GasRateStartHonorLastWellTest.CheckedChanged, _
                                    GasRateStartUserSpecified.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' CheckedChanged fires for the button being cleared as well as the one being set; only
            ' the newly checked one carries on, so the work runs once per switch.
            If Not CType(sender, System.Windows.Forms.RadioButton).Checked Then Exit Sub

            With DataWellSegment.ProductionModel.GasDeclineModel
                If GasRateStartUserSpecified.Checked Then .PredictionStartOption = ParameterSpecification.UserSpecified
                If GasRateStartHonorLastHistorical.Checked Then .PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                If GasRateStartHonorLastWellTest.Checked Then .PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
            End With

            WriteGasRateURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the option through the indexed PredictionStartOption with MaintainTechUR; unlike the
    ''' gas and oil handlers, it does not call a writer afterwards.
    ''' </summary>
    Private Sub CgrWgrStartOptions_CheckedChanged(sender As Object, e As System.EventArgs) Handles CgrWgrStartOptionHistoricalsRadioButton.CheckedChanged, _
                CgrWgrStartOptionWellTestRadioButton.CheckedChanged, CgrWgrStartUserSpecifiedRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, System.Windows.Forms.RadioButton).Checked Then Exit Sub

            With DataWellSegment.ProductionModel.GasDeclineModel
                If CgrWgrStartUserSpecifiedRadioButton.Checked Then _
                        .PredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified
                If CgrWgrStartOptionHistoricalsRadioButton.Checked Then _
                        .PredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = _
                            ParameterSpecification.HonorLastPriorHistorical
                If CgrWgrStartOptionWellTestRadioButton.Checked Then _
                        .PredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = _
                            ParameterSpecification.HonorLastPriorWellTest
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Sets LiquidRateStartOption on the oil/water model with MaintainTechUR, with no writer call
    ''' afterwards.
    ''' </summary>
    Private Sub LiquidRateAtStartOptions_CheckedChanged(sender As Object, e As System.EventArgs) Handles LiquidRateAtStartLastHistoricalRadioButton.CheckedChanged, _
                LiquidRateAtStartLastWelltestRadioButton.CheckedChanged, LiquidRateAtStartUserSpecifiedRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, System.Windows.Forms.RadioButton).Checked Then Exit Sub

            With DataWellSegment.ProductionModel.OilWaterDeclineModel
                If LiquidRateAtStartUserSpecifiedRadioButton.Checked Then .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = _
                            ParameterSpecification.UserSpecified
                If LiquidRateAtStartLastHistoricalRadioButton.Checked Then .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = _
                            ParameterSpecification.HonorLastPriorHistorical
                If LiquidRateAtStartLastWelltestRadioButton.Checked Then .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = _
                            ParameterSpecification.HonorLastPriorWellTest
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the option on the oil RateModel, and only then rewrites the oil decline inputs.
    ''' </summary>
    Private Sub OilRateStartOptions_CheckedChanged(sender As Object, e As System.EventArgs) Handles OilRateStartHonorLastWellTest.CheckedChanged, OilRateStartUserSpecified.CheckedChanged, _
                OilRateStartHonorLastHistorical.CheckedChanged

        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, System.Windows.Forms.RadioButton).Checked Then Exit Sub

            With DataWellSegment.ProductionModel.OilWaterDeclineModel
                If OilRateStartUserSpecified.Checked Then .RateModel.PredictionStartOption = ParameterSpecification.UserSpecified
                If OilRateStartHonorLastHistorical.Checked Then .RateModel.PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                If OilRateStartHonorLastWellTest.Checked Then .RateModel.PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
            End With

            ' Must follow the option assignment, because the writer reads PredictionStartOption to
            ' choose its branch.
            WriteOilRateURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the water-cut start option on CutModel, then rewrites the cut inputs so the new
    ''' option takes effect.
    ''' </summary>
    Private Sub WcStartOptions_CheckedChanged(sender As Object, e As System.EventArgs) Handles WcStartHonorLastWellTest.CheckedChanged, _
                WcStartUserSpecified.CheckedChanged, WcStartHonorLastHistorical.CheckedChanged

        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, System.Windows.Forms.RadioButton).Checked Then Exit Sub

            With DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
                If WcStartUserSpecified.Checked Then .PredictionStartOption = ParameterSpecification.UserSpecified
                If WcStartHonorLastHistorical.Checked Then .PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                If WcStartHonorLastWellTest.Checked Then .PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
            End With

            WriteCutURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

End Class
