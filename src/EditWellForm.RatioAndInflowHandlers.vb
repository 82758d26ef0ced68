Imports FUTUREApplication

Partial Friend Class EditWellForm
    Inherits EditRunEntityForm

    Private Sub GorTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gorAtEndTextBox.Validating, gorAtStartTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            With DataWellSegment.ProductionModel.OilWaterDeclineModel
                Dim cumAtStart As Double
                Dim gorAtStart As Double
                Dim urGivenGor As Double
                Dim gorAtEnd As Double
                Dim subsidiaryTrendActionOnNegativeValues As DeclineModel.SubsidiaryTrendActionOnNegativeValues
                If DataWellSegment.ProductionModel.OilWaterDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
                    If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                        cumAtStart = .PrimaryDeclineModel.CumHydrocarbonAtPlateauEnd
                    Else
                        cumAtStart = GUIWellSegment.CumOilAtPredStart
                    End If
                    gorAtStart = ConvertFromGuiStringToFieldUnits(gorAtStartTextBox.Text, PhysicalQuantityList.GorPQ, 1, 1)
                Else
                    cumAtStart = .CumOilAtPointThatGorStartHonours
                    gorAtStart = .GorAtPointThatPredictionStartHonours
                End If
                gorAtEnd = ConvertFromGuiStringToFieldUnits(gorAtEndTextBox.Text, PhysicalQuantityList.GorPQ, 1, 1)
                If CutOffOption_RelevantForLiquidAndGorTrends.Checked Then
                    urGivenGor = .PrimaryDeclineModel.URwithCutOff(.PrimaryDeclineModel.CutOff)
                Else
                    urGivenGor = .PrimaryDeclineModel.TechnicalUR
                End If
                If DataWellSegment.ProductionModel.OilWaterDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified And (sender Is gorAtEndTextBox) Then
                    subsidiaryTrendActionOnNegativeValues = DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint
                Else
                    subsidiaryTrendActionOnNegativeValues = DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint
                End If
                .SetGorTrendFromTwoPoints(cumAtStart, gorAtStart, urGivenGor, gorAtEnd, subsidiaryTrendActionOnNegativeValues)
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub CgrTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CgrAtStartTextBox.Validating, CgrAtEndTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            With DataWellSegment.ProductionModel.GasDeclineModel
                Dim cumAtStart As Double
                Dim cgrAtStart As Double
                Dim urGivenCgr As Double
                Dim cgrAtEnd As Double
                Dim subsidiaryTrendActionOnNegativeValues As DeclineModel.SubsidiaryTrendActionOnNegativeValues
                If DataWellSegment.ProductionModel.GasDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
                    If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                        cumAtStart = .CumHydrocarbonAtPlateauEnd
                    Else
                        cumAtStart = GUIWellSegment.CumTotalGasAtPredStart - GUIWellSegment.CumLiftGasAtPredStart
                    End If
                    cgrAtStart = ConvertFromGuiStringToFieldUnits(CgrAtStartTextBox.Text, PhysicalQuantityList.CgrWgrPQ, 0.001, 0.001)
                Else
                    cumAtStart = .CumProdGasAtPointThatCgrWgrStartHonours
                    cgrAtStart = .CgrAtPointThatPredictionStartHonours
                End If
                cgrAtEnd = ConvertFromGuiStringToFieldUnits(CgrAtEndTextBox.Text, PhysicalQuantityList.CgrWgrPQ, 0.001, 0.001)
                If NoCutOffsOption_GasRate.Checked Then
                    urGivenCgr = .TechnicalUR
                Else
                    urGivenCgr = .URwithCutOff(.CutOff)
                End If
                If DataWellSegment.ProductionModel.GasDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified And (sender Is CgrAtEndTextBox) Then
                    subsidiaryTrendActionOnNegativeValues = DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint
                Else
                    subsidiaryTrendActionOnNegativeValues = DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint
                End If
                .SetCgrTrendFromTwoPoints(cumAtStart, cgrAtStart, urGivenCgr, cgrAtEnd, subsidiaryTrendActionOnNegativeValues)
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub WgrTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WgrAtStartTextBox.Validating, WgrAtEndTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            With DataWellSegment.ProductionModel.GasDeclineModel
                Dim cumAtStart As Double
                Dim wgrAtStart As Double
                Dim urGivenCgr As Double
                Dim wgrAtEnd As Double
                Dim subsidiaryTrendActionOnNegativeValues As DeclineModel.SubsidiaryTrendActionOnNegativeValues
                If DataWellSegment.ProductionModel.GasDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
                    If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                        cumAtStart = .CumHydrocarbonAtPlateauEnd
                    Else
                        cumAtStart = GUIWellSegment.CumTotalGasAtPredStart
                    End If
                    wgrAtStart = ConvertFromGuiStringToFieldUnits(WgrAtStartTextBox.Text, PhysicalQuantityList.CgrWgrPQ, 0.001, 0.001)
                Else
                    cumAtStart = .CumProdGasAtPointThatCgrWgrStartHonours
                    wgrAtStart = .WgrAtPointThatPredictionStartHonours
                End If
                wgrAtEnd = ConvertFromGuiStringToFieldUnits(WgrAtEndTextBox.Text, PhysicalQuantityList.CgrWgrPQ, 0.001, 0.001)
                If NoCutOffsOption_GasRate.Checked Then
                    urGivenCgr = .TechnicalUR
                Else
                    urGivenCgr = .URwithCutOff(.CutOff)
                End If
                If DataWellSegment.ProductionModel.GasDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified And (sender Is WgrAtEndTextBox) Then
                    subsidiaryTrendActionOnNegativeValues = DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint
                Else
                    subsidiaryTrendActionOnNegativeValues = DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint
                End If
                .SetWgrTrendFromTwoPoints(cumAtStart, wgrAtStart, urGivenCgr, wgrAtEnd, subsidiaryTrendActionOnNegativeValues)
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub wellCountTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles wellCountTextBox.Validating
        Try
            If IsNumeric(wellCountTextBox.Text) Then
                DataWellSegment.WellCountContribution = CDbl_Bounded(wellCountTextBox.Text, 0)
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub IncrementToSingleWellComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles IncrementToSingleWellComboBox.SelectedIndexChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            GUIWellSegment.SingleWellForIncAcc = GUIWellSegment.ParentModel.WellSegmentFoundFromName(IncrementToSingleWellComboBox.Text, True)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub


    Private Sub JoinTableDateTimePicker_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles JoinTableDateTimePicker.Validating, JoinHistoryDateTimePicker.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            Dim dtp As DateTimePicker = DirectCast(sender, DateTimePicker)
            With DataWellSegment.ProductionModel
                If .ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                    If Not .TableIsAdjustable Then
                        With .TableFromProfile
                            If .JoinOption = TableFromDbProfile.TableJoinOptions.SpecifyPoints Then
                                If sender Is JoinTableDateTimePicker Then
                                    .JoinTableDate = dtp.Value.AddSeconds(1)
                                Else
                                    .JoinHistDate = dtp.Value.AddSeconds(1)
                                End If
                            End If
                        End With
                    End If
                End If
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub UdfWeightTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UdfLiftGasWeightTextBox.Validating, UdfWaterWeightTextBox.Validating, UdfOilWeightTextBox.Validating, UdfPGasWeightTextBox.Validating
        Try
            Dim gasMetToFieldConvMult As Double = 1 / GUIWellSegment.ParentModel.UdfGasWeightFieldToMetricConversionMultiplier
            If sender Is UdfOilWeightTextBox Then
                DataWellSegment.UdfOilWeight = ConvertFromGuiStringToFieldUnits(UdfOilWeightTextBox.Text, GUIWellSegment.ParentModel.UdfLiquidWeightPhysicalQuantity, 1, 1)
            ElseIf sender Is UdfWaterWeightTextBox Then
                DataWellSegment.UdfWaterWeight = ConvertFromGuiStringToFieldUnits(UdfWaterWeightTextBox.Text, GUIWellSegment.ParentModel.UdfLiquidWeightPhysicalQuantity, 1, 1)
            ElseIf sender Is UdfPGasWeightTextBox Then
                DataWellSegment.UdfProdGasWeight = ConvertFromGuiStringToFieldUnits(UdfPGasWeightTextBox.Text, GUIWellSegment.ParentModel.UdfGasWeightPhysicalQuantity, gasMetToFieldConvMult, 1)
            ElseIf sender Is UdfLiftGasWeightTextBox Then
                DataWellSegment.UdfLiftGasWeight = ConvertFromGuiStringToFieldUnits(UdfLiftGasWeightTextBox.Text, GUIWellSegment.ParentModel.UdfGasWeightPhysicalQuantity, gasMetToFieldConvMult, 1)
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub InflowRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GppRadioButton.CheckedChanged, LinearInflowRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            If DirectCast(sender, RadioButton).Checked = False Then Return
            If sender Is LinearInflowRadioButton Then
                DataWellSegment.InflowEquation = WellProperties.InflowEquationTypes.Linear
            Else
                DataWellSegment.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub Gpp_TextBoxes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Gpp_A_TextBox.Validating, Gpp_F_TextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            If sender Is Gpp_A_TextBox Then
                DataWellSegment.GPP_A = ConvertFromGuiStringToFieldUnits(Gpp_A_TextBox.Text, PhysicalQuantityList.GPP_PQ, 1, 1)
            Else
                DataWellSegment.GPP_F = ConvertFromGuiStringToFieldUnits(Gpp_F_TextBox.Text, PhysicalQuantityList.QuaternionPQ, 1, 1)
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub LiquidRateTrendTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LiquidRateAtEndTextBox.Validating, LiquidRateAtStartTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            With DataWellSegment.ProductionModel.OilWaterDeclineModel
                Dim cumAtStart As Double
                Dim liquidRateAtStart As Double
                Dim urGivenLiquidRate As Double
                Dim liquidRateAtEnd As Double
                Dim subsidiaryTrendActionOnNegativeValues As DeclineModel.SubsidiaryTrendActionOnNegativeValues
                If .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
                    If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                        cumAtStart = .PrimaryDeclineModel.CumHydrocarbonAtPlateauEnd
                    Else
                        cumAtStart = GUIWellSegment.CumOilAtPredStart
                    End If
                    liquidRateAtStart = ConvertFromGuiStringToFieldUnits(LiquidRateAtStartTextBox.Text, PhysicalQuantityList.RatePQ, 1, 1) / DataWellSegment.ProductionModel.FactorToConvertFromOperatingDayRateToChartRate
                Else
                    cumAtStart = .CumOilAtPointThatLiquidStartHonours
                    liquidRateAtStart = .LiquidRateAtPointThatLiquidRateStartHonours
                End If
                liquidRateAtEnd = ConvertFromGuiStringToFieldUnits(LiquidRateAtEndTextBox.Text, PhysicalQuantityList.RatePQ, 1, 1) / DataWellSegment.ProductionModel.FactorToConvertFromOperatingDayRateToChartRate
                If CutOffOption_RelevantForLiquidAndGorTrends.Checked Then
                    urGivenLiquidRate = .PrimaryDeclineModel.URwithCutOff(.PrimaryDeclineModel.CutOff)
                Else
                    urGivenLiquidRate = .PrimaryDeclineModel.TechnicalUR
                End If
                If .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified And (sender Is LiquidRateAtEndTextBox) Then
                    subsidiaryTrendActionOnNegativeValues = DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint
                Else
                    subsidiaryTrendActionOnNegativeValues = DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint
                End If
                .SetLiquidRateTrendFromTwoPoints(cumAtStart, liquidRateAtStart, urGivenLiquidRate, liquidRateAtEnd, subsidiaryTrendActionOnNegativeValues)
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub FprDataCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FprDataCheckBox.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            GUIWellSegment.ReportFlowPressureRelationFlag = FprDataCheckBox.Checked
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub tubingNameBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tubingNameBrowseButton.Click
        Try
            ShowOpenRunDialog(tubingNameTextBox, MyModelEntity.ParentModel.Database.Address, FUTUREDatabase.RecentFolderTypes.OpenPipeline, EvvezoBrowser.TypesToOpen.Pipelines, False)
            DataWellSegment.CreatePipelineFromLongName(tubingNameTextBox.Text)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub


    Private Sub ShowCurbsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowCurbsButton.Click
        Try
            'N.B. At present the form just presents the modifications of type mtCurb for the node then selected. To edit,
            ' use normal modifications form!
            Dim f As New TableEditCurbForm(MyModelEntity.ParentModel) With {.SetInitialParametersForAddedEntity = AddressOf SetNodeToModifyToThisNode}
            f.EntitiesCollection.Clear()
            f.EntitiesCollection.AddRange(GUIWellSegment.GetAllCurbs)
            f.DGVEditTable.Columns("EntityForModificationName").ReadOnly = True

            f.ShowDialog(fMainForm)
            f.Close()
            f.Dispose()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub SetNodeToModifyToThisNode(ByVal newEntity As EntityInModel)
        DirectCast(newEntity, Modification).EntityForModification = GUIWellSegment
    End Sub

    Private Sub EnterUrOrDeclineRateRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnterDeclineRateRadioButton.CheckedChanged, EnterUrRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            If DirectCast(sender, RadioButton).Checked = False Then Return
            If sender Is EnterDeclineRateRadioButton Then
                GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR = True
            Else
                GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR = False
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub _SSTab1_DeclineTabPage3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SSTab1_GasTabPage.Enter, _SSTab1_OilDeclineTabPage.Enter
        Try
            If sender Is _SSTab1_GasTabPage Then
                DeclineRateOrUrGroupBox.Top = InitialOptionsGroupBox_Gas.Top
                _SSTab1_GasTabPage.Controls.Add(DeclineRateOrUrGroupBox)
            Else
                DeclineRateOrUrGroupBox.Top = InitialOptionsGroupBox.Top
                _SSTab1_OilDeclineTabPage.Controls.Add(DeclineRateOrUrGroupBox)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DeclineFitComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeclineFitComboBox.SelectedIndexChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            Select Case DeclineFitComboBox.Text
                Case "Autofit declines to historical data"
                    DataWellSegment.ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.AutoFitHistoricalData
                Case "Autofit declines to welltest data"
                    DataWellSegment.ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.AutoFitWellTestData
                Case Else
                    DataWellSegment.ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.ManualFit
            End Select
            DataWellSegment.ProductionModel.AutoFitWouldNeedRefreshing = True
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub CalculateInflowParametersButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalculateInflowParametersButton.Click, CalculateLinearInflowParametersButton.Click
        Try
            Dim f As New CalculateInflowPerformanceParameters(DataWellSegment)

            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If f.ConversionSuccessful Then
                    DataWellSegment.RateMultiplier = 1
                    If DataWellSegment.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure Then
                        DataWellSegment.GPP_A = f.GPP_A
                        DataWellSegment.GPP_F = f.GPP_F
                    Else
                        DataWellSegment.InitialLiquidPI = f.FluidPI
                    End If
                    MyModelEntity.RaiseUserActionCompletionEvents(Me)
                End If
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub PrimaryControlRadioButtons_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrimaryControlByRatesRadioButton.CheckedChanged, PrimaryControlByPressuresRadioButton.CheckedChanged

        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            If DirectCast(sender, RadioButton).Checked = False Then Return
            If GUIWellSegment.ProfileType <> Well.ProfileTypes.Simple Then
                EvvezoTaskDialog.EvvezoMsgBox("The primary control on infill or incremental wells needs always to be 'Rates from Production Model'", MsgBoxStyle.Information, "Evvezo FUTURES")
            ElseIf MyModelEntity.ParentModel.PrimaryWellControlIsAlwaysProdModelRates Then
                EvvezoTaskDialog.EvvezoMsgBox("The primary control on wells is currently fixed, in Model settings, to be always 'Rates from Production Model'", MsgBoxStyle.Information, "Evvezo FUTURES")
            Else
                If sender Is PrimaryControlByRatesRadioButton Then
                    DataWellSegment.PrimaryControlIsProdModelRates = True
                Else
                    DataWellSegment.PrimaryControlIsProdModelRates = False
                End If
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub AutoScaleOnWellChangeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AutoScaleOnWellChangeCheckBox.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            FutureApp.AutoScaleDeclineChartsOnChangeOfWell = AutoScaleOnWellChangeCheckBox.Checked
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    Private Sub ActivityGroupLagTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ActivityGroupLagTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return

            If IsNumeric(ActivityGroupLagTextBox.Text) Then
                DataWellSegment.CompletionLag = CDbl(ActivityGroupLagTextBox.Text)
            Else
                DataWellSegment.CompletionLag = 0
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub PResOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PResFromBHPOption.CheckedChanged, PResFromReservoirOption.CheckedChanged, PResFromTHPOption.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            Dim rb As RadioButton = DirectCast(sender, RadioButton)
            If rb.Checked Then
                If rb Is PResFromReservoirOption Then
                    DataWellSegment.LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromReservoir
                ElseIf rb Is PResFromBHPOption Then
                    DataWellSegment.LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromWellTableBhp
                ElseIf rb Is PResFromTHPOption Then
                    DataWellSegment.LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromWellTableThp
                End If
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
