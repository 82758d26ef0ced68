' Decides which of the well editor's controls are enabled, visible or relabelled, based on the
' entity's approval status, the well segment's node status, its production model, its network type
' and its pressure options. SetControlEnabling makes one ordered pass over the controls. It first
' re-enables the auto-fit decline controls. It then returns early for a non-Working entity or a
' disabled well. Otherwise it sets each control group in turn, and a later step can override an
' earlier one. The field m_GlobalControlDisableApplied records that a form-wide disable was done,
' so a later call for a Working, active well can switch everything back on before the finer rules
' run. SetUserSpecifiedOrAutoLabels separately captions a set of radio buttons from the decline
' fit option.
Partial Class EditWellForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' SetControlEnabling enables these two only when the table join option is SpecifyPoints and
    ''' historical production exists at run start; otherwise they are disabled.
    ''' </summary>
    Public WithEvents PointInHistoryLabel As Label
    Public WithEvents JoinHistoryCumText As TextBox

    ''' <summary>
    ''' Every radio button in radioButtonsForUserSpecifiedOrAuto gets the same caption: "User
    ''' specified" when the decline fit option is UserSpecified, and "Auto" for any other fit
    ''' option.
    ''' </summary>
    Private Sub SetUserSpecifiedOrAutoLabels()
        Dim labelText As String
        If DataWellSegment.ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.UserSpecified Then
            labelText = "User specified"
        Else
            labelText = "Auto"
        End If
        For Each optionButton As RadioButton In radioButtonsForUserSpecifiedOrAuto
            optionButton.Text = labelText
        Next
    End Sub

    ''' <summary>
    ''' Reads MyModelEntity, DataWellSegment and GUIWellSegment and writes only Enabled, Visible and
    ''' Text on controls; it changes no model data, so it can be rerun after any setting changes.
    ''' </summary>
    Private Sub SetControlEnabling()
        Dim enableControls As Boolean
        Dim ctl As Control

        ' These are switched on first so that the auto-fit check near the end is the only
        ' working-path step that turns them off; without this, a disable from an earlier call
        ' would persist after the fit option changes to user specified.
        For Each ctl In declineControlsDisabledForAutoFit
            ctl.Enabled = True
        Next

        ' Any approval status other than Working makes the form read-only: everything is disabled,
        ' then only the form shell, navigation buttons, tabs, charts and scenario selection are
        ' re-enabled before returning.
        If MyModelEntity.ApprovalStatus <> EntityInModel.ApprovalStates.Working Then
            wf1_name.BackColor = MyModelEntity.ApprovalColor
            ToggleControls(Me, False)
            ' Recorded so the next call for a Working entity knows it must undo this form-wide
            ' disable before applying the detailed rules.
            m_GlobalControlDisableApplied = True
            ' Parents are re-enabled top-down because a control inside a disabled container stays
            ' unusable even when its own Enabled is True.
            Me.Enabled = True
            ContentContainer.Enabled = True
            ButtonsPanel.Enabled = True
            ' OK is re-enabled only when more than one GUI entity is open; with a count of 1 it
            ' keeps the disabled state ToggleControls gave it, while Cancel is always re-enabled.
            If GUIEntities.Count > 1 Then
                OK_Button.Enabled = True
            End If
            Cancel_Button.Enabled = True
            SSTab1.Enabled = True
            For Each page As TabPage In SSTab1.TabPages
                page.Enabled = True
            Next
            ' For read-only table models the chart button is re-enabled so the table can still be
            ' viewed; for other model types it stays disabled.
            If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                viewChartButton.Enabled = True
            End If
            ToggleControls(ChartsTabPage, True)
            ToggleControls(ScenarioSelection, True)
            Exit Sub
        End If

        wf1_name.BackColor = commonPropertiesColor
        ' The form-wide re-enable runs once per disable. Without it, controls left disabled by a
        ' previous read-only or disabled-well pass would stay off, because the rules below touch
        ' only some of them.
        If m_GlobalControlDisableApplied Then
            ToggleControls(Me, True)
            m_GlobalControlDisableApplied = False
        End If

        Dim pageIndex As Integer
        ' For a disabled well, the first four tab pages (indices 0 to 3) keep only
        ' wf1_activecheck, wf1_name, wf1_par, wf1_res and Label1 to Label3 enabled. Every other
        ' control on those pages is disabled and all later rules are skipped. SSTab1 must have at
        ' least four pages.
        If DataWellSegment.Status = NodeStates.Disabled Then
            For pageIndex = 0 To 3
                For Each ctl In SSTab1.TabPages(pageIndex).Controls
                    If Not (ctl Is wf1_activecheck Or ctl Is wf1_name Or ctl Is wf1_par Or ctl Is wf1_res Or ctl Is Label1 Or ctl Is Label2 Or ctl Is Label3) Then
                        ctl.Enabled = False
                    Else
                        ctl.Enabled = True
                    End If
                Next
            Next
            m_GlobalControlDisableApplied = True
            Exit Sub
        End If

        ' Implementation work locks both the drilling and activity group boxes. Historical
        ' production at run start locks drilling and leaves the activity group editable only if
        ' one is already set. Otherwise the activity group box is available if a group is set or
        ' the segment can be assigned to one.
        If DataWellSegment.ImplementationWork IsNot Nothing Then
            DrillingGroupBox.Enabled = False
            ActivityGroupBox.Enabled = False
        ElseIf GUIWellSegment.HistoricalProductionExistsAtRunStart Then
            DrillingGroupBox.Enabled = False
            If GUIWellSegment.ActivityGroup IsNot Nothing Then
                ActivityGroupBox.Enabled = True
            Else
                ActivityGroupBox.Enabled = False
            End If
        Else
            If GUIWellSegment.ActivityGroup IsNot Nothing Or GUIWellSegment.IsAssignableToAnActivityGroup Then
                ActivityGroupBox.Enabled = True
            Else
                ActivityGroupBox.Enabled = False
            End If
            DrillingGroupBox.Enabled = True
            ' With an activity group set, the onstream date and project inputs are disabled and
            ' ProjectFromActivityGroupLabel is shown in their place.
            If GUIWellSegment.ActivityGroup Is Nothing Then
                OnstreamDateLabel.Enabled = True
                OnstreamDatePicker.Enabled = True
                ProjectsComboBox.Enabled = True
                ProjectLabel.Enabled = True
                ProjectFromActivityGroupLabel.Visible = False
            Else
                OnstreamDateLabel.Enabled = False
                OnstreamDatePicker.Enabled = False
                ProjectsComboBox.Enabled = False
                ProjectLabel.Enabled = False
                ProjectFromActivityGroupLabel.Visible = True
            End If
        End If

        ' Increment settings apply only to non-Simple profile types.
        If GUIWellSegment.ProfileType = Well.ProfileTypes.Simple Then
            IncrementGroupBox.Enabled = False
        Else
            IncrementGroupBox.Enabled = True
        End If

        ' Three overlapping lists are set from the model type: tableControls for Table,
        ' reservoirModelControls for Reservoir, and tableOrReservoirControls for either. A control
        ' placed in more than one list ends with the value from the last loop that touches it.
        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In tableControls
            ctl.Enabled = enableControls
        Next

        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Reservoir Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In reservoirModelControls
            ctl.Enabled = enableControls
        Next

        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Or DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Reservoir Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In tableOrReservoirControls
            ctl.Enabled = enableControls
        Next

        ' For Table models, TableIsAdjustable decides which of the two table panels is visible.
        ' The adjustable case disables lookup, browse, chart and join controls. For other model
        ' types both panels are hidden.
        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
            AdjustableTablePointsBox.Enabled = True
            If DataWellSegment.ProductionModel.TableIsAdjustable Then
                SpectreTablePanel.Visible = False
                AdjustableTablePanel.Visible = True
                tableRunNameBox.Enabled = False
                Label15.Enabled = False
                tableEntityNameCombo.Enabled = False
                Label17.Enabled = False
                tableBrowse.Enabled = False
                viewChartButton.Enabled = False
                tableJoinFrame.Enabled = False
                TableLookupGroupBox1.Enabled = False
            Else
                SpectreTablePanel.Visible = True
                AdjustableTablePanel.Visible = False
                ' All five lookup options are disabled first, then only the ones that fit are
                ' re-enabled. An incremental profile enables just the operating-days option; for a
                ' non-incremental profile, a production network enables oil and gas, and an
                ' injection network enables only its matching injection option.
                TableLookupByOilOption.Enabled = False
                TableLookupByGasOption.Enabled = False
                TableLookupByInjectionGas.Enabled = False
                TableLookupByInjectionWater.Enabled = False
                TableLookupByOpDaysOption.Enabled = False
                If GUIWellSegment.IsIncrementalProfile Then
                    TableLookupByOpDaysOption.Enabled = True
                Else
                    Select Case GUIWellSegment.ParentNetwork.NetworkType
                        Case Network.NetworkTypeList.ftProduction
                            TableLookupByOilOption.Enabled = True
                            TableLookupByGasOption.Enabled = True
                        Case Network.NetworkTypeList.ftGasInjection
                            TableLookupByInjectionGas.Enabled = True
                        Case Network.NetworkTypeList.ftWaterInjection
                            TableLookupByInjectionWater.Enabled = True
                        ' Any other network type raises an exception, which ends the method, so
                        ' controls handled after this point keep their previous state.
                        Case Else
                            Throw New ApplicationException("Unexpected network type. Please contact support - tel 555-0100 or email support@vendor.example. ")
                    End Select
                End If
            End If
        Else
            SpectreTablePanel.Visible = False
            AdjustableTablePanel.Visible = False
        End If

        ' The decline lists follow the same overlapping pattern as the table and reservoir lists:
        ' Decline only, GasOnly only, or either of the two.
        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In oilWaterDeclineControls
            ctl.Enabled = enableControls
        Next

        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In gasOnlyDeclineControls
            ctl.Enabled = enableControls
        Next

        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Or DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In oilWaterOrGasDeclineControls
            ctl.Enabled = enableControls
        Next

        ' Each "honour last historical" option requires a historical point before the prediction
        ' start, and each "last well test" option requires a well test before it. NoDataFound on
        ' either lookup disables the matching group of five options.
        With GUIWellSegment
            Dim historicalAvailable As Boolean = Not .LastHistoricalPriorToStart.NoDataFound
            OilRateStartHonorLastHistorical.Enabled = historicalAvailable
            GasRateStartHonorLastHistorical.Enabled = historicalAvailable
            WcStartHonorLastHistorical.Enabled = historicalAvailable
            LiquidRateAtStartLastHistoricalRadioButton.Enabled = historicalAvailable
            CgrWgrStartOptionHistoricalsRadioButton.Enabled = historicalAvailable
            Dim wellTestAvailable As Boolean = Not .LastWellTestPriorToStart.NoDataFound
            OilRateStartHonorLastWellTest.Enabled = wellTestAvailable
            GasRateStartHonorLastWellTest.Enabled = wellTestAvailable
            WcStartHonorLastWellTest.Enabled = wellTestAvailable
            LiquidRateAtStartLastWelltestRadioButton.Enabled = wellTestAvailable
            CgrWgrStartOptionWellTestRadioButton.Enabled = wellTestAvailable
        End With

        ' Each start-value text box is editable only when its prediction start option is
        ' UserSpecified; any other option disables the box.
        If DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.PredictionStartOption = DeclineModel.PredictionStartOptions.UserSpecified Then
            OilRateAtDeclineStartTextBox.Enabled = True
        Else
            OilRateAtDeclineStartTextBox.Enabled = False
        End If

        If DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel.PredictionStartOption = DeclineModel.PredictionStartOptions.UserSpecified Then
            WcAtStartTextBox.Enabled = True
        Else
            WcAtStartTextBox.Enabled = False
        End If

        ' The liquid-rate start option is queried with the MaintainTechUR setting, and the same
        ' argument is used for the CGR/WGR and GOR checks below.
        If DataWellSegment.ProductionModel.OilWaterDeclineModel.LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = DeclineModel.PredictionStartOptions.UserSpecified Then
            LiquidRateAtStartTextBox.Enabled = True
        Else
            LiquidRateAtStartTextBox.Enabled = False
        End If

        If DataWellSegment.ProductionModel.GasDeclineModel.PredictionStartOption = DeclineModel.PredictionStartOptions.UserSpecified Then
            GasRateAtDeclineStartTextBox.Enabled = True
        Else
            GasRateAtDeclineStartTextBox.Enabled = False
        End If

        If DataWellSegment.ProductionModel.GasDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = DeclineModel.PredictionStartOptions.UserSpecified Then
            CgrAtStartTextBox.Enabled = True
            WgrAtStartTextBox.Enabled = True
        Else
            CgrAtStartTextBox.Enabled = False
            WgrAtStartTextBox.Enabled = False
        End If

        If DataWellSegment.ProductionModel.OilWaterDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = DeclineModel.PredictionStartOptions.UserSpecified Then
            gorAtStartTextBox.Enabled = True
        Else
            gorAtStartTextBox.Enabled = False
        End If

        ' This runs after the decline-type enabling so that auto fit wins. For example, with a
        ' Decline model and a non-user fit, a control in both oilWaterDeclineControls and
        ' declineControlsDisabledForAutoFit ends disabled.
        If DataWellSegment.ProductionModel.DeclineFitOption <> ProductionModel.DeclineFitOptions.UserSpecified Then
            For Each ctl In declineControlsDisabledForAutoFit
                ctl.Enabled = False
            Next
        End If

        ' Cumulatives at prediction start are editable only when they are not read from history.
        If GUIWellSegment.ReadCumsAtPredStartFromHistFlag Then
            enableControls = False
        Else
            enableControls = True
        End If
        For Each ctl In cumulativesAtStartControls
            ctl.Enabled = enableControls
        Next

        If GUIWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In prodNetworkControls
            ctl.Enabled = enableControls
        Next
        ' ConstantPIOption is the inverse of the production-network controls: it is enabled only
        ' for injection and other non-production networks.
        ConstantPIOption.Enabled = Not enableControls

        ' A NaN API at zero cumulative oil disables the density-versus-cumulative input together
        ' with its two labels.
        If Double.IsNaN(DataWellSegment.APIatZeroCumOil) Then
            dDensity_dCumTextBox.Enabled = False
            dDensity_dCumLabel.Enabled = False
            dDensity_dCumUnitsLabel.Enabled = False
        Else
            dDensity_dCumTextBox.Enabled = True
            dDensity_dCumLabel.Enabled = True
            dDensity_dCumUnitsLabel.Enabled = True
        End If

        ' Each exclusion list is disabled only for its own network type. For example, a water
        ' injection network enables notGasInjNetworkControls and disables
        ' notWaterInjNetworkControls.
        If GUIWellSegment.ParentNetwork.NetworkType <> Network.NetworkTypeList.ftGasInjection Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In notGasInjNetworkControls
            ctl.Enabled = enableControls
        Next

        If GUIWellSegment.ParentNetwork.NetworkType <> Network.NetworkTypeList.ftWaterInjection Then
            enableControls = True
        Else
            enableControls = False
        End If
        For Each ctl In notWaterInjNetworkControls
            ctl.Enabled = enableControls
        Next

        ' Join-point inputs for the table side need only the SpecifyPoints option. The
        ' history-side inputs also need historical production at run start. Any other join option
        ' disables all eleven controls.
        If DataWellSegment.ProductionModel.TableFromProfile.JoinOption = TableFromDbProfile.TableJoinOptions.SpecifyPoints Then
            JoinCumLabel.Enabled = True
            JoinDateLabel.Enabled = True
            PointInTableLabel.Enabled = True
            JoinTableCumText.Enabled = True
            JoinTableCumUnitsLabel.Enabled = True
            JoinTableDateTimePicker.Enabled = True
            If GUIWellSegment.HistoricalProductionExistsAtRunStart Then
                PointInHistoryLabel.Enabled = True
                JoinHistoryCumText.Enabled = True
                JoinHistoryCumUnitsLabel.Enabled = True
                JoinHistoryDateTimePicker.Enabled = True
                SetJoinHistToPredStartButton.Enabled = True
            Else
                PointInHistoryLabel.Enabled = False
                JoinHistoryCumText.Enabled = False
                JoinHistoryCumUnitsLabel.Enabled = False
                JoinHistoryDateTimePicker.Enabled = False
                SetJoinHistToPredStartButton.Enabled = False
            End If
        Else
            JoinCumLabel.Enabled = False
            JoinDateLabel.Enabled = False
            PointInTableLabel.Enabled = False
            JoinTableCumText.Enabled = False
            JoinTableCumUnitsLabel.Enabled = False
            JoinTableDateTimePicker.Enabled = False
            PointInHistoryLabel.Enabled = False
            JoinHistoryCumText.Enabled = False
            JoinHistoryCumUnitsLabel.Enabled = False
            JoinHistoryDateTimePicker.Enabled = False
            SetJoinHistToPredStartButton.Enabled = False
        End If

        ' wf2_opt_res is only ever disabled here, when the parent reservoir's model type is None;
        ' otherwise it keeps whatever state earlier steps left.
        If DataWellSegment.ParentReservoirProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.None Then
            wf2_opt_res.Enabled = False
        End If

        ' Pressure-related inputs (FPR data, THP limit, VFP input and controllable pressure drop)
        ' are enabled only while the segment is calculating pressures.
        If DataWellSegment.IsCalculatingPressures Then
            FprDataCheckBox.Enabled = True
            ThpLimitLabel.Enabled = True
            ThpLimitsUnitsLabel.Enabled = True
            ThpLimitTextBox.Enabled = True
            VFPInputGroupBox.Enabled = True
            ControllablePressureDropCheckBox.Enabled = True
        Else
            FprDataCheckBox.Enabled = False
            ThpLimitLabel.Enabled = False
            ThpLimitsUnitsLabel.Enabled = False
            ThpLimitTextBox.Enabled = False
            VFPInputGroupBox.Enabled = False
            ControllablePressureDropCheckBox.Enabled = False
        End If

        If DataWellSegment.LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromReservoir Then
            ResDatumShiftGroupBox.Enabled = True
        Else
            ResDatumShiftGroupBox.Enabled = False
        End If

        ' The inflow equation picks which group box is shown: the pseudo-pressure factors for
        ' GasPseudoPressure, and the linear inflow box for every other equation.
        If DataWellSegment.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure Then
            GppFactorsGroupBox.Visible = True
            LinearInflowGroupBox.Visible = False
        Else
            GppFactorsGroupBox.Visible = False
            LinearInflowGroupBox.Visible = True
        End If

        ' The pressure-from-table options are usable only for a non-adjustable table model.
        ' Because this is the last step, the early exit skips only the disable-and-explain branch,
        ' which otherwise appends a note to each caption on when the option applies.
        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table AndAlso Not DataWellSegment.ProductionModel.TableIsAdjustable Then
            PResFromBHPOption.Enabled = True
            PResFromTHPOption.Enabled = True
            PResFromBHPOption.Text = "from Well Table BHP"
            PResFromTHPOption.Text = "from Well Table THP"
            Exit Sub
        End If
        PResFromBHPOption.Enabled = False
        PResFromTHPOption.Enabled = False
        PResFromBHPOption.Text = "from Well Table BHP (valid only if well production model is from a Spectre Well Table)"
        PResFromTHPOption.Text = "from Well Table THP (valid only if well production model is from a Spectre Well Table)"
    End Sub

End Class
