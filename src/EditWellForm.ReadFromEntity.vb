Partial Class EditWellForm
    Inherits EditRunEntityForm

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Fills the dialog from the GUI and data well segments. Several steps depend on order:
    ''' controls are cleared before they are filled, the fill routine runs before the PI label is
    ''' set, and enabling and label flags come last.
    ''' </summary>
    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()

        UpdateLabelsForNetworkType()
        SetDeclineStartDisplayPreferencesFromMySettings()

        ' The model-wide choice between decline rate and UR decides which radio button starts
        ' checked.
        If GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR Then
            EnterDeclineRateRadioButton.Checked = True
        Else
            EnterUrRadioButton.Checked = True
        End If

        ' The other-network check is shown only when the model has more than one network.
        If GUIWellSegment.ParentModel.Networks.Count > 1 Then
            otherNetworkCheck.Visible = True
        Else
            otherNetworkCheck.Visible = False
        End If

        With GUIWellSegment
            'Add this well's details to the edit boxes. 
            wf1_name.Text = .Name
            wf1_res.Text = .ParentReservoir.Name
            wf1_par.Text = .ParentNode.Name
            If .Project Is Nothing Then
                ' A well with no project selects the empty entry rather than leaving the previous
                ' selection.
                ProjectsComboBox.SelectedItem = ""
            Else
                ProjectsComboBox.SelectedItem = .Project.Name
            End If

            If .ProjectGroupOverriding Is Nothing Then
                ProjectGroupOverridingComboBox.SelectedItem = ""
            Else
                ProjectGroupOverridingComboBox.SelectedItem = .ProjectGroupOverriding.Name
            End If

        End With
        'Output the well-specific stuff from FutureProductionSegment
        With DataWellSegment
            'Set the radio for the inflow equation
            Select Case .InflowEquation
                Case WellProperties.InflowEquationTypes.Linear
                    LinearInflowRadioButton.Checked = True
                    GppFactorsGroupBox.Enabled = False
                    wf1_pi.Enabled = True
                    PI_label.Enabled = True
                    PIunitsLabel.Enabled = True
                    ' Values of 1.0E+20 or more are shown as a blank box rather than converted.
                    If .InitialLiquidPI < 1.0E+20 Then
                        'Prod index: output in units depending on whether the well produces oil or whether it produces gas only...
                        If .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly _
                            Or .Well.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                            ' Gas-only models and gas injection networks show the PI as a gas
                            ' productivity index, with an extra 1.0E-03 factor. All other wells
                            ' use the liquid index.
                            wf1_pi.Text = ConvertFromFieldToGuiUnitsString(.InitialLiquidPI, _
                              PhysicalQuantityList.ftGasProdIndex, 1.0E-03) 'in ksm3/sm3/bar, etc
                        Else
                            wf1_pi.Text = ConvertFromFieldToGuiUnitsString(.InitialLiquidPI, PhysicalQuantityList.ftLiquidProdIndex)
                        End If
                    Else
                        wf1_pi.Text = ""
                    End If
                Case WellProperties.InflowEquationTypes.GasPseudoPressure
                    GppRadioButton.Checked = True
                    GppFactorsGroupBox.Enabled = True
                    wf1_pi.Enabled = False
                    PI_label.Enabled = False
                    PIunitsLabel.Enabled = False
                    Gpp_A_TextBox.Text = ConvertFromFieldToGuiUnitsString(.GPP_A, PhysicalQuantityList.ftGpp_A)
                    Gpp_F_TextBox.Text = ConvertFromFieldToGuiUnitsString(.GPP_F, PhysicalQuantityList.ftGpp_F)
            End Select

            OnstreamDatePicker.Value = .TerminationDate

            ' Cost is multiplied by 1.0E-06 before formatting, so a stored 2,500,000 goes into the
            ' box as 2.5.
            CostTextBox.Text = ConvertFromFieldToGuiUnitsString(1.0E-06 * .Cost, PhysicalQuantityList.ftOther)

            CashFlowComboBox.Text = GUIWellSegment.CashFlowName
            currencyComboBox.Text = GUIWellSegment.CurrencyUnit

            If GUIWellSegment.ActivityGroup IsNot Nothing Then
                ActivityGroupComboBox.Text = GUIWellSegment.ActivityGroup.Name
            Else
                ActivityGroupComboBox.Text = ""
            End If
            ' Any linkage other than ToGroupEnd is shown as a link to the group start.
            If .CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd Then
                ActivityGroupLinkComboBox.Text = "Link to Group End"
            Else
                ActivityGroupLinkComboBox.Text = "Link to Group Start"
            End If
            ActivityGroupLagTextBox.Text = .CompletionLag.ToString
            wellCountTextBox.Text = .WellCountContribution.ToString

            'Set up the drilling and workover section (either in sequence, group or on the well itself).
            With DataWellSegment
                OnstreamDatePicker.Value = .TerminationDate 'Find out whether the well has any work overs to be done, and put this in the well terminate box if necessary.
                ' The tests run in priority order: historical production at run start wins, then a
                ' work sequence, then an activity group, then the plain case. Reordering them
                ' changes which source the box title names.
                If GUIWellSegment.HistoricalProductionExistsAtRunStart Then
                    'If this option is set, the well date will be is set from historical data.
                    DrillingGroupBox.Text = "Drilling and start-up (set from HISTORICAL data)" 'Drilling and start-up (set from historical data)
                    WorkSequenceLabel.Text = ""
                ElseIf .ImplementationWork IsNot Nothing Then
                    'If the well is part of a drilling sequence
                    DrillingGroupBox.Text = "Drilling and start-up (set in Work Sequence)"
                    WorkSequenceLabel.Text = "Well is part of " & .ImplementationWork.ParentSequenceProperties.WorkSequence.Name
                ElseIf GUIWellSegment.ActivityGroup IsNot Nothing Then
                    'If the well is explicitly part of an activity group..
                    DrillingGroupBox.Text = "Drilling and start-up (set in Activity Group)"
                    ' An activity group need not belong to a work sequence. The sequence name is
                    ' shown only when its implementation work is present.
                    If DataWellSegment.ActivityGroupProperties.ImplementationWork IsNot Nothing Then
                        WorkSequenceLabel.Text = "Well is part of " & DataWellSegment.ActivityGroupProperties.ImplementationWork.ParentSequenceProperties.WorkSequence.Name
                    Else
                        WorkSequenceLabel.Text = ""
                    End If
                Else
                    'If the well is not part of a drilling sequence, and is not explicitly part of an activity group..
                    DrillingGroupBox.Text = "Drilling and start-up"
                    WorkSequenceLabel.Text = ""
                End If
            End With

            ratesMultiplierTextbox.Text = ConvertFromFieldToGuiUnitsString(.RateMultiplier, PhysicalQuantityList.ftOther)
            reservesMultiplierTextBox.Text = ConvertFromFieldToGuiUnitsString(.ReservesMultiplier, PhysicalQuantityList.ftOther)
            ValueMultiplierTextBox.Text = ConvertFromFieldToGuiUnitsString(.ValueMultiplier, PhysicalQuantityList.ftOther)
            If UnitsLabel.IsMetric Then
                ' Metric units show the surface oil density in kg/m3 as a default hint. Field
                ' units show it in deg API.
                OilDensityGroupBox.Text = "Oil density at surface conditions (leave blank to use reservoir value, " & .ParentReservoirProperties.OilComposition.OilDensityAtSurface_Metric(0).ToString & " kg/m3)"
            Else
                OilDensityGroupBox.Text = "Oil density at surface conditions (leave blank to use reservoir value, " & .ParentReservoirProperties.OilComposition(0).ToString & " deg API)"
            End If
            ' NaN marks an unset value. When the original density is NaN, the density slope box is
            ' blanked too, whatever the stored slope is.
            If Double.IsNaN(.APIatZeroCumOil) Then
                OriginalOilDensityTextBox.Text = ""
                dDensity_dCumTextBox.Text = ""
            Else
                OriginalOilDensityTextBox.Text = ConvertFromFieldToGuiUnitsString(.APIatZeroCumOil, PhysicalQuantityList.ftOilDensity)
                If Double.IsNaN(.delAPI_delCumOil) Then
                    dDensity_dCumTextBox.Text = ""
                Else
                    ' The slope is passed 1.0E+06 for both extra factors of the
                    ' density-per-cumulative quantity.
                    dDensity_dCumTextBox.Text = ConvertFromFieldToGuiUnitsString(.delAPI_delCumOil, PhysicalQuantityList.ftDelOilDensityDelOil, 1.0E+06, 1.0E+06)
                End If
            End If

            wf1_weight.Text = ConvertFromFieldToGuiUnitsString(.ShareOfReservoirProductionUserSpecified, PhysicalQuantityList.ftOther)

            ' The reservoir equilibrium FGLR is rounded to 4 decimals for the label. The unit
            ' suffix is added below according to the unit system.
            Label35.Text = "Equilibrium free-gas:liquid ratio (leave blank for well to converge to reservoir equilibrium FGLR = " & Math.Round(ConvertFromFieldToGuiUnitsDbl(.ParentReservoirProperties.MaterialBalance.EquilibriumFreeGasLiquidRatio, PhysicalQuantityList.ftGOR), 4)
            If UnitsLabel.IsMetric Then
                Label35.Text &= " ksm³/sm³)"
            Else
                Label35.Text &= " kscf/stb)"
            End If
            ' No Case Else here. Any other gas option leaves the radio buttons and frames in
            ' whatever state they already had.
            Select Case .ProductionModel.GasOptionWithDecline
                Case ProductionModel.GasOptionsWithDecline.FglrTrend 'By default we start off with gas options of GOR or FGLR trend.
                    OptionFGLR.Checked = True
                    FGLRparametersFrame.Visible = True
                    gorTrendFrame.Visible = False
                    gasRateDeclineFrame.Visible = False
                Case ProductionModel.GasOptionsWithDecline.GorTrend 'By default we start off with gas options of GOR or FGLR trend.
                    optionGorTrend.Checked = True
                    FGLRparametersFrame.Visible = False
                    gorTrendFrame.Visible = True
                    gasRateDeclineFrame.Visible = False
                Case ProductionModel.GasOptionsWithDecline.DeclineModel
                    optionGasDecline.Checked = True
                    FGLRparametersFrame.Visible = False
                    gorTrendFrame.Visible = False
                    gasRateDeclineFrame.Visible = True
            End Select
            ' A gas well's rate comes from its gas-rate decline whatever the gas option.
            If .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then gasRateDeclineFrame.Visible = True

            wf1_uptime.Text = ConvertFromFieldToGuiUnitsString(DataWellSegment.UptimeFactor, PhysicalQuantityList.ftOther)
        End With

        'Output the Rate constraints
        With DataWellSegment
            ' Rate limits are formatted in the order oil, water, liquid, total gas, lift gas,
            ' produced gas. The gas limits carry the 1.0E-03 factor.
            _wf1_maxrates_1.Text = ConvertFromFieldToGuiUnitsString(.OilConstraint, PhysicalQuantityList.ftLiquidRate)
            _wf1_maxrates_2.Text = ConvertFromFieldToGuiUnitsString(.WaterConstraint, PhysicalQuantityList.ftLiquidRate)
            _wf1_maxrates_3.Text = ConvertFromFieldToGuiUnitsString(.LiquidConstraint, PhysicalQuantityList.ftLiquidRate)
            _wf1_maxrates_4.Text = ConvertFromFieldToGuiUnitsString(.TotalGasConstraint, PhysicalQuantityList.ftGasRate, 1.0E-03) ' have to convert from inputed msm3 /d to sm3/d
            _wf1_maxrates_5.Text = ConvertFromFieldToGuiUnitsString(.LiftGasConstraint, PhysicalQuantityList.ftGasRate, 1.0E-03) ' have to convert from inputed msm3 /d to sm3/d
            _wf1_maxrates_6.Text = ConvertFromFieldToGuiUnitsString(.ProdGasConstraint, PhysicalQuantityList.ftGasRate, 1.0E-03) ' have to convert from inputed msm3 /d to sm3/d
            GasLiftTargetTGLRbox.Text = ConvertFromFieldToGuiUnitsString(.TGLRConstraint, PhysicalQuantityList.ftGOR)

            ' The two TGLR radio buttons are exclusive, so exactly one of them is checked.
            If .TGLRonlyBelowMaxLiftGas Then
                TGLRonlyBelowMaxRadioButton.Checked = True
            Else
                TGLRalwaysRadioButton.Checked = True
            End If
        End With

        'Output the decline stops
        With DataWellSegment.TopChoke 'Output the decline/Abandonment rates.
            AbandonmentOilRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.AbandonmentOilRate, PhysicalQuantityList.ftLiquidRate)
            ' The gas abandonment rate uses the same 1.0E-03 factor as the gas rate limits.
            AbandonmentGasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.AbandonmentGasRate, PhysicalQuantityList.ftGasRate, 1.0E-03)  'have to convert from inputed msm3 /d to sm3/d
            wf1_watercut.Text = ConvertFromFieldToGuiUnitsString(.AbandonmentWaterCut, PhysicalQuantityList.ftOther)
            wf1_gor.Text = ConvertFromFieldToGuiUnitsString(.AbandonmentPGOR, PhysicalQuantityList.ftGOR)
        End With

        'Output the Unecon data
        With GUIWellSegment.ParentModel
            UdfOilWeightTextBox.Text = ConvertFromFieldToGuiUnitsString(DataWellSegment.UdfOilWeight, .UdfLiquidWeightPhysicalQuantity)
            UdfWaterWeightTextBox.Text = ConvertFromFieldToGuiUnitsString(DataWellSegment.UdfWaterWeight, .UdfLiquidWeightPhysicalQuantity)
            ' Gas weights take both their quantity and their conversion multiplier from the model.
            ' Liquid weights take only the quantity.
            UdfPGasWeightTextBox.Text = ConvertFromFieldToGuiUnitsString(DataWellSegment.UdfProdGasWeight, .UdfGasWeightPhysicalQuantity, .UdfGasWeightFieldToMetricConversionMultiplier)
            UdfLiftGasWeightTextBox.Text = ConvertFromFieldToGuiUnitsString(DataWellSegment.UdfLiftGasWeight, .UdfGasWeightPhysicalQuantity, .UdfGasWeightFieldToMetricConversionMultiplier)
        End With

        'Output the authin data
        With DataWellSegment
            powerBaseLoadTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedConstant, PhysicalQuantityList.ftOther)

            powerForOilTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.Oil, PhysicalQuantityList.ftInverseLiquid)

            PowerForWaterTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.Water, PhysicalQuantityList.ftInverseLiquid)

            powerForTotalGasTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.TotalGas, PhysicalQuantityList.ftInverseGas)

            powerForLiftGasTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.LiftGas, PhysicalQuantityList.ftInverseGas)

            powerForInjWaterTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.InjectionWater, PhysicalQuantityList.ftInverseLiquid)

            powerForInjGasTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.InjectionGas, PhysicalQuantityList.ftInverseGas)
        End With


        'Select the correct profile type and update the increment to wells/reservoir options with the correct group name
        Select Case GUIWellSegment.ProfileType
            Case Well.ProfileTypes.Simple
                ProfileType_Simple_RadioButton.Checked = True
            Case Well.ProfileTypes.Infill
                ProfileType_Infill_RadioButton.Checked = True
            Case Well.ProfileTypes.Increment
                ProfileType_Increment_RadioButton.Checked = True
            Case Else
                ' An unrecognised profile type throws an ApplicationException, which stops the
                ' rest of the form from being filled.
                Throw New System.ApplicationException("Unexpected Profile Type. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
        End Select
        UpdateIncrementGroupLabel()

        ' The single-well combo is disabled and cleared first. Only the IndividualWell case turns
        ' it back on and gives it a name.
        IncrementToSingleWellComboBox.Enabled = False
        IncrementToSingleWellComboBox.Text = ""

        'Select the correct increment recipient type (note, the logic regarding when wells increment themselves is performed by combotest_click())
        Select Case GUIWellSegment.IncrementRecipient
            Case Well.IncrementRecipients.Reservoir
                IncrementToReservoirRadioButton.Checked = True
            Case Well.IncrementRecipients.NodeDirectDescendentWells
                IncrementToNodeDirectWellsRadioButton.Checked = True
            Case Well.IncrementRecipients.NodeAllLowerWells
                IncrementToNodeAllWellsRadioButton.Checked = True
            Case Well.IncrementRecipients.NodeDirectDescendentWellsWithSameReservoir
                IncrementToSameParentNodeAndSameReservoirRadioButton.Checked = True
            Case Well.IncrementRecipients.NodeAllLowerWellsWithSameReservoir
                IncrementToLowerWellsWithSameReservoirRadioButton.Checked = True
            Case Well.IncrementRecipients.IndividualWell
                IncrementToSingleWellRadioButton.Checked = True
                IncrementToSingleWellComboBox.Enabled = True
                IncrementToSingleWellComboBox.Text = GUIWellSegment.NameOfSingleWellForIncAcc
            Case Else
                ' An unrecognised increment recipient throws as well, with the same effect.
                Throw New System.ApplicationException("Unexpected increment recipient. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
        End Select

        'Select the correct production model for the well.
        Select Case DataWellSegment.ProductionModel.ProductionModelType
            Case ProductionModel.ProductionModelTypes.Reservoir
                wf2_opt_res.Checked = True
                DeclineFitComboBox.Enabled = False
            Case ProductionModel.ProductionModelTypes.Table
                wf2_opt_table.Checked = True
                DeclineFitComboBox.Enabled = False
            Case ProductionModel.ProductionModelTypes.GasOnly
                wf2_opt_gas.Checked = True
                DeclineFitComboBox.Enabled = True
            Case ProductionModel.ProductionModelTypes.Decline
                wf2_opt_decline.Checked = True
                DeclineFitComboBox.Enabled = True
            Case ProductionModel.ProductionModelTypes.ConstantPI
                ConstantPIOption.Checked = True
                DeclineFitComboBox.Enabled = False
        End Select

        Select Case DataWellSegment.ProductionModel.DeclineFitOption
            Case ProductionModel.DeclineFitOptions.AutoFitHistoricalData
                DeclineFitComboBox.Text = "Autofit declines to historical data"
            Case ProductionModel.DeclineFitOptions.AutoFitWellTestData
                DeclineFitComboBox.Text = "Autofit declines to welltest data"
            ' Any fit option other than the two autofits is shown as manual fitting.
            Case Else
                DeclineFitComboBox.Text = "Manually fit declines"
        End Select

        If DataWellSegment.PrimaryControlIsProdModelRates Then
            PrimaryControlByRatesRadioButton.Checked = True
        Else
            PrimaryControlByPressuresRadioButton.Checked = True
        End If

        ' The table controls are cleared before any model-type check, so models that are not table
        ' models always show them empty.
        tableRunNameBox.Text = ""
        tableEntityNameCombo.Items.Clear()
        tableEntityNameCombo.Text = ""

        'If there's a well-specific table, insert the values into the datagrid
        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
            honourTableShutInPeriodsCheckBox.Checked = DataWellSegment.ProductionModel.TableFromProfile.HonourShutInPeriods
            With DataWellSegment.ProductionModel
                If .TableIsAdjustable Then
                    AdjustableTableRadioButton.Checked = True

                    tableRunNameBox.Text = ""

                    tableEntityNameCombo.Items.Clear()
                    tableEntityNameCombo.Text = ""

                    ' The grid gets exactly NumberOfAdjustablePoints rows before the loop, so
                    ' every row index the loop uses exists.
                    dgvAdjTable.RowCount = .AdjTable.NumberOfAdjustablePoints 'With a fresh table, it should already have exactly the right number of lines.
                    For plotIndex = 0 To .AdjTable.NumberOfAdjustablePoints - 1
                        Dim row As DataGridViewRow = dgvAdjTable.Rows(plotIndex)

                        'Insert the data into the columns. The hidden last column is just a link to the datatable holding the FORECAST.
                        Dim xVal As Double = .AdjTable.AdjPt_XValues(plotIndex)
                        ' The X value is converted to GUI units first, then multiplied by 1.0E-06.
                        ' A converted value of 12,000,000 therefore goes into the grid as 12
                        ' before significant-figure rounding.
                        row.Cells(Xvals.Index).Value = sig_fig_convert(1.0E-06 * ConvertFromFieldToGuiUnitsDbl(xVal, PhysicalQuantityList.ftLiquidCumulative), 6)
                        row.Cells(DateColumn.Index).Value = ToFUTUREStoredDateFormat(.AdjTable.ForecastDateFromTableIndexVariable(xVal))
                        Dim fluidRate = .AdjTable.AdjPt_RefFluidRate(plotIndex)

                        'To avoid the sensitivity in the case of the gas injection wells (since the oil and water are ~0 the entered rate can be vacted by 1 orig
                        'Previously, the constructor was growing the tables with different values of 1.0E-20 based on ptevious version of the code (when there was
                        'the difference betveen oil based growing and gas based growing
                        'perhaps sensible approach to check this is to test the well PWM7 R2.pars where the pipeline with the adjustable points defined is atached
                        'in the facility view
                        If .NetworkType = Network.NetworkTypeList.ftGasInjection Then
                            row.Cells(MainFluidRate.Index).Value = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(fluidRate, PhysicalQuantityList.ftGasRate), 6)
                        Else
                            row.Cells(MainFluidRate.Index).Value = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(fluidRate, PhysicalQuantityList.ftLiquidRate), 6)
                        End If
                        ' Only production networks fill the water cut, liquid rate and GOR cells.
                        ' For other network types those cells are left as they are.
                        If .NetworkType = Network.NetworkTypeList.ftProduction Then
                            Dim waterCut = 1.0# - .AdjTable.AdjPt_OilCut(plotIndex)
                            row.Cells(WC.Index).Value = sig_fig_convert(waterCut, 6)
                            ' Liquid rate is the reference fluid rate divided by the oil cut. With
                            ' a rate of 100 and an oil cut of 0.25, the water cut is 0.75 and the
                            ' liquid rate is 400. An oil cut of zero gives Infinity here, not an
                            ' exception, because this is Double division.
                            Dim lRate = fluidRate / .AdjTable.AdjPt_OilCut(plotIndex)
                            row.Cells(LiquidRate.Index).Value = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(lRate, PhysicalQuantityList.ftLiquidRate), 6)
                            Dim gasOilRatio = .AdjTable.AdjPt_PGOR(plotIndex)
                            row.Cells(GOR.Index).Value = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(gasOilRatio, PhysicalQuantityList.ftGOR), 6)
                        End If
                    Next plotIndex
                Else
                    'Spectre table.

                    'Remove any trailing adjtable lines.
                    dgvAdjTable.RowCount = 0 'removing a line
                    SpectreTableRadioButton.Checked = True

                    ' When the profile has no data, the run name and entity combo stay blank from
                    ' the clearing above.
                    If Not .TableFromProfile.NoDataAvailable Then
                        tableRunNameBox.Text = .TableFromProfile.Run.LongName

                        Utilities.FillEntityNameComboBox(.TableFromProfile.Run, tableEntityNameCombo.Items)
                        tableEntityNameCombo.Text = .TableFromProfile.EntityName
                    End If
                End If

                ' The adjustable point count is shown for both adjustable and Spectre tables.
                AdjustableTablePointsBox.Text = .AdjTable.NumberOfAdjustablePoints.ToString

                ' Index variables not tested here, including oil, fall through to the oil option
                ' with liquid cumulative scaling. Gas indices use the 1.0E-09 and 1.0E-06 factors,
                ' and operating days are formatted without any factor.
                If .Table.IndexVariable = TableIndexVariables.ftProdGas Then
                    TableLookupByGasOption.Checked = True
                    JoinTableCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 1.0E-06)
                    JoinHistoryCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 1.0E-06)
                ElseIf .Table.IndexVariable = TableIndexVariables.ftInjectionGas Then
                    TableLookupByInjectionGas.Checked = True
                    JoinTableCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 1.0E-06)
                    JoinHistoryCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 1.0E-06)
                ElseIf .Table.IndexVariable = TableIndexVariables.ftOperatingDays Then
                    TableLookupByOpDaysOption.Checked = True
                    JoinTableCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftOther)
                    JoinHistoryCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftOther)
                ElseIf .Table.IndexVariable = TableIndexVariables.ftInjectionWater Then
                    TableLookupByInjectionWater.Checked = True
                    JoinTableCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftLiquidCumulative, 1.0E-06, 1.0E-06)
                    JoinHistoryCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftLiquidCumulative, 1.0E-06, 1.0E-06)
                Else
                    TableLookupByOilOption.Checked = True
                    JoinTableCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftLiquidCumulative, 1.0E-06, 1.0E-06)
                    JoinHistoryCumText.Text = ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftLiquidCumulative, 1.0E-06, 1.0E-06)
                End If
                'UPDATE TABLE JOIN DETAILS - TABLE AND HISTORY DATETIMEPICKERS, TABLE OR HISTORY CUMULATIVE TEXTBOXES AND JOIN OPTION OPTION BUTTONS
                JoinTableDateTimePicker.Value = .TableFromProfile.JoinTableDate
                JoinHistoryDateTimePicker.Value = .TableFromProfile.JoinHistDate
                ' An unrecognised join option throws, and nothing after this point in the method
                ' is filled.
                Select Case .TableFromProfile.JoinOption
                    Case TableFromDbProfile.TableJoinOptions.StandardJoin
                        TableJoinStandardRadioButton.Checked = True
                    Case TableFromDbProfile.TableJoinOptions.SpecifyPoints
                        TableJoinSpecifiedRadioButton.Checked = True
                    Case Else
                        Throw New System.ApplicationException("Unexpected Table join option. Please contact Evvezo")
                End Select

            End With
        End If

        'If there is an abandonment choke in the well, we update the OilWaterDeclineModel.CutModel.CutOff to the value from the Choke to ensure the WC cutoff for the well consistently applied.
        If Not Double.IsNaN(DataWellSegment.TopChoke.AbandonmentWaterCut) Then
            ' Reading the form also writes to the model. The decline cut model's cut-off is set to
            ' one minus the choke's abandonment water cut, so a water cut of 0.95 gives a cut-off
            ' of 0.05. This runs on every read, and only when the water cut is not NaN.
            DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel.CutOff = 1 - DataWellSegment.TopChoke.AbandonmentWaterCut
        End If

        Select Case DataWellSegment.LocalReservoirPressureOption
            Case WellProperties.LocalReservoirPressureOptions.FromReservoir
                PResFromReservoirOption.Checked = True
            Case WellProperties.LocalReservoirPressureOptions.FromWellTableBhp
                PResFromBHPOption.Checked = True
            Case WellProperties.LocalReservoirPressureOptions.FromWellTableThp
                PResFromTHPOption.Checked = True
            ' An unrecognised pressure option is shown as taken from the reservoir.
            Case Else
                PResFromReservoirOption.Checked = True
        End Select
        CalculateThpCheckBox.Checked = DataWellSegment.IsCalculatingPressures

        FprDataCheckBox.Checked = GUIWellSegment.ReportFlowPressureRelationFlag

        If DataWellSegment.TopPipeline IsNot Nothing Then
            tubingNameTextBox.Text = DataWellSegment.TopPipeline.DatabaseLongName
        Else
            tubingNameTextBox.Text = ""
        End If

        'And the choke data
        ControllablePressureDropCheckBox.Checked = DataWellSegment.TopChoke.ControllablePressureDrop

        'And the pressure limits
        PressureDatumShiftTextBox.Text = ConvertFromFieldToGuiUnitsString(DataWellSegment.ReservoirWellDatumShift, PhysicalQuantityList.ftPressure)
        BhpLimitTextBox.Text = ConvertFromFieldToGuiUnitsString(DataWellSegment.ManifoldPressureLimit, PhysicalQuantityList.ftPressure)
        ThpLimitTextBox.Text = ConvertFromFieldToGuiUnitsString(DataWellSegment.ThpLimit, PhysicalQuantityList.ftPressure)

        'Set up the read cums from hist buttons
        With GUIWellSegment
            If .ReadCumsAtPredStartFromHistFlag Then
                readCumsFromHistCheck.CheckState = System.Windows.Forms.CheckState.Checked
                ' This call runs before DateHistCumsActuallyAvailable is tested below. Keep that
                ' order so the test sees whatever the call sets.
                .ReadCumsAtPredStartFromHistIfNecessary()
                ' A date equal to the model start date is the exact case. Any later date is
                ' reported to the user as the last date available.
                If .DateHistCumsActuallyAvailable = .ParentModel.TimeSteps.StartDate Then
                    readCumsFromHistCheck.Text = "Read from historical data"
                ' Any date on or before 1 Jan 1900 is treated as no historical cumulatives for
                ' this well.
                ElseIf .DateHistCumsActuallyAvailable <= #1/1/1900# Then
                    readCumsFromHistCheck.Text = "Read from historical data (but none available for this well)"
                Else
                    readCumsFromHistCheck.Text = "Read from historical data (given for last date available, " & ToFUTUREStoredDateFormat(.DateHistCumsActuallyAvailable) & ")"
                End If
            Else
                readCumsFromHistCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                readCumsFromHistCheck.Text = "Read from historical data"
            End If

            If .ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                ' Oil and water cumulatives are divided by 1,000,000 before conversion, so a
                ' stored 5,000,000 becomes 5. Gas uses the extra factors of the gas cumulative
                ' quantity instead. All three are shown to 10 significant figures.
                oilCumAtStartTextBox.Text = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(.CumOilAtPredStart / 1000000, PhysicalQuantityList.ftLiquidCumulative), 10)
                gasCumAtStartTextBox.Text = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(.CumTotalGasAtPredStart, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 1.0E-06), 10)
                waterCumAtStartTextBox.Text = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(.CumWaterAtPredStart / 1000000, PhysicalQuantityList.ftLiquidCumulative), 10)
            Else
                ' Wells outside production networks have no oil cumulative, so the box shows "0".
                ' Gas and water show the injection cumulatives.
                oilCumAtStartTextBox.Text = "0"
                gasCumAtStartTextBox.Text = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(.CumGasInjAtPredStart, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 1.0E-06), 10)
                waterCumAtStartTextBox.Text = sig_fig_convert(ConvertFromFieldToGuiUnitsDbl(.CumWaterInjAtPredStart / 1000000, PhysicalQuantityList.ftLiquidCumulative), 10)
            End If
        End With

        FillBoxesEtcFromFormDeclineModel() 'Need to fill boxes like flowcorr etc - particularly because this data may have been improved since the last time we looked at the well.

        'Need to do this again after the flowcorr has been done - otherwise the option gets confused if the flowcorr gets reset in the fillboxes routine.
        'FillBoxesEtc..() calls SetFormEnablingBasedOnRunStatus which deals with enabling / disabling the radio buttons etc
        If DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly _
            Or GUIWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
            ' The PI units label is set after the fill call above. It uses the same gas/liquid
            ' test as the PI value.
            PIunitsLabel.Text = UnitsLabel.GasProductivityIndex
        Else
            PIunitsLabel.Text = UnitsLabel.LiquidProductivityIndex
        End If

        ' Only the ShutIn status unchecks the active box. Every other status shows the well as
        ' active.
        If DataWellSegment.Status = NodeStates.Disabled Then
            wf1_activecheck.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            wf1_activecheck.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' Enabling runs after every value is loaded, so it reflects the final state of the radio
        ' buttons and check boxes.
        SetControlEnabling()

        'Set the flags so the labels understand whether the values being enterd in the forms make sense.
        SetUserSpecifiedOrAutoLabels()

    End Sub

#End Region
End Class
