' Pushes the user's edits on the well editing form into the well's model objects. It covers the
' adjustable rate table grid, the limit and density text boxes, the group, cost and currency
' combos, and the profile and lookup option buttons. Each handler writes the control's value to
' DataWellSegment, GUIWellSegment or MyFutureUserSettings and then calls
' RaiseUserActionCompletionEvents; on an exception it reports through ErrorsFromGUI and calls the
' _WithExceptionHandling variant instead. Handlers driven by checked or selection changes return
' early while m_Initialising or m_ReadingFormDataFromEntity is set, so the form does not write
' back values while it is being loaded. Grid edits and pastes both go through Write_dgvAdjTable,
' which rebuilds the whole adjustable table from the grid.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports SpreadsheetGear
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

Partial Friend Class EditWellForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' Double-clicking any of the five chart containers flips the Embedded flag of the chart form
    ''' tied to that container. If no chart form is associated, GetAssociatedChartForm returns
    ''' Nothing and the click does nothing.
    ''' </summary>
    Private Sub ChartContainer_DoubleClick(sender As Object, e As EventArgs) _
    Handles RateChartContainer.DoubleClick, RateCumChartContainer.DoubleClick, WcCumChartContainer.DoubleClick, PZChartContainer.DoubleClick, FGLRChartContainer.DoubleClick
        ' Dock/Undock the InteractiveChartForm  whose container has been doubleclicked, if possible
        Try
            Dim Container As Control = TryCast(sender, Control)
            Dim ChartForm As InteractiveChartForm = GetAssociatedChartForm(Container)
            If ChartForm IsNot Nothing Then ChartForm.Embedded = Not ChartForm.Embedded
        Catch ex As Exception
            ' No completion events are raised on this path, because this handler writes nothing to
            ' the model.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The index of the edited column becomes the priority column for Write_dgvAdjTable. That
    ''' column decides which of oil rate, liquid rate and water cut is held as entered and which are
    ''' derived from the others.
    ''' </summary>
    Private Sub dgvAdjTable_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAdjTable.CellEndEdit
        Try
            Write_dgvAdjTable(e.ColumnIndex)
            ' Raised only after the whole table has been rewritten, so listeners see the new
            ' table.
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds every adjustable point from its grid row, not just the edited one, and replaces the
    ''' table in a single SetUpFromArraysIndX call. The grid must hold at least
    ''' NumberOfAdjustablePoints rows, because rows are read by index. The factors f2, r and f4 are
    ''' obtained by converting 1.0 from GUI units to field units, so multiplying a cell value by a
    ''' factor converts that value.
    ''' </summary>
    Private Sub Write_dgvAdjTable(ByVal IndexOfPriorityColumn As Integer)

        ' n is the last index, inclusive, so each array declared below has
        ' NumberOfAdjustablePoints elements.
        Dim n As Integer = DataWellSegment.ProductionModel.AdjTable.NumberOfAdjustablePoints - 1
        Dim i As Integer
        Dim IndepPoints(n), Oil(n), Water(n), GORs(n), Gas(n), Spare(n) As Double
        Dim f2, f4, FluidRate, CalculatedLiquidRate, r, BswFrac As Double
        Dim row As DataGridViewRow
        f2 = ConvertFromGuiStringToFieldUnits(1.0#, PhysicalQuantityList.LiquidVolume)
        r = ConvertFromGuiStringToFieldUnits(1.0#, PhysicalQuantityList.GasOilRatio)
        f4 = ConvertFromGuiStringToFieldUnits(1.0#, PhysicalQuantityList.GasVolume)

        ' Array elements not assigned for a network type keep the Double default of zero. For
        ' example, Oil and Water stay zero on a gas injection well.
        For i = 0 To n
            row = dgvAdjTable.Rows(i)
            Select Case GUIWellSegment.ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftGasInjection
                    ' The X cell is scaled by 1,000,000, so X is entered in millions of the
                    ' displayed gas volume unit. For example, 2.5 with f4 = 1 gives 2,500,000.
                    IndepPoints(i) = 1000000.0# * f4 * CDbl(row.Cells(Xvals.Index).Value)
                    GORs(i) = 1.0#
                    ' Gas holds the reciprocal of the converted rate. For example, a rate cell of
                    ' 500 with f4 = 1 gives 0.002. A zero rate gives Double infinity rather than
                    ' an exception.
                    Gas(i) = 1.0# / (f4 * CDbl(row.Cells(MainFluidRate.Index).Value))   ' This is to stop the gas injection table examining gas in preference to oil

                Case Network.NetworkTypeList.ftWaterInjection
                    IndepPoints(i) = 1000000.0# * f2 * CDbl(row.Cells(Xvals.Index).Value)
                    Water(i) = 1.0#
                    Gas(i) = 1.0# / (f2 * CDbl(row.Cells(MainFluidRate.Index).Value))   ' This is to stop the water injection table examining water in preference to oil
                ' For production wells, Oil is fixed at 1, so Water and Gas below are expressed
                ' per unit of oil.
                Case Network.NetworkTypeList.ftProduction
                    IndepPoints(i) = 1000000.0# * f2 * CDbl(row.Cells(Xvals.Index).Value)
                    Oil(i) = 1.0#
                    GORs(i) = r * CDbl(row.Cells(GOR.Index).Value)
                    ' The priority column chooses which quantity is kept as typed. The user
                    ' settings then decide whether the water cut or the oil rate is kept fixed
                    ' while the other is recomputed.
                    Select Case IndexOfPriorityColumn
                        Case MainFluidRate.Index
                            FluidRate = f2 * CDbl(row.Cells(MainFluidRate.Index).Value)
                            If MyFutureUserSettings.KeepBSWfixedWhenAdjustingOilRate Then
                                ' The water cut is capped at 0.9999999 so that 1 - BswFrac on the
                                ' Water line can never be zero. For example, a cell value of 1
                                ' gives Water = 9,999,999.
                                BswFrac = Min(row.Cells(WC.Index).Value, 0.9999999)
                            Else
                                CalculatedLiquidRate = f2 * CDbl(row.Cells(LiquidRate.Index).Value)
                                If CalculatedLiquidRate > 0.0# Then
                                    ' The water cut is derived from the oil and liquid rates. For
                                    ' example, an oil rate of 800 and a liquid rate of 1000 give 1
                                    ' - 0.8 = 0.2.
                                    BswFrac = 1.0# - FluidRate / CalculatedLiquidRate
                                Else
                                    ' A zero or negative liquid rate is treated as having no
                                    ' water.
                                    BswFrac = 0.0#
                                End If
                            End If
                        Case LiquidRate.Index
                            CalculatedLiquidRate = f2 * CDbl(row.Cells(LiquidRate.Index).Value)
                            If MyFutureUserSettings.KeepBSWfixedWhenAdjustingLiquidRate Then
                                BswFrac = Min(row.Cells(WC.Index).Value, 0.9999999)
                                ' The oil rate follows from the liquid rate and the held water
                                ' cut. For example, a liquid rate of 1000 and a cut of 0.25 give
                                ' an oil rate of 750.
                                FluidRate = CalculatedLiquidRate * (1.0# - BswFrac)
                            Else
                                FluidRate = f2 * CDbl(row.Cells(MainFluidRate.Index).Value)
                                If CalculatedLiquidRate > 0.0# Then
                                    BswFrac = 1.0# - FluidRate / CalculatedLiquidRate
                                Else
                                    BswFrac = 0.0#
                                End If
                            End If
                        ' Any other column index lands here, including edits to the X or GOR
                        ' columns, and those follow the water-cut rules.
                        Case Else   ' WC
                            BswFrac = Min(row.Cells(WC.Index).Value, 0.9999999)
                            If MyFutureUserSettings.KeepOilRateFixedWhenAdjustingBSW Then
                                FluidRate = f2 * CDbl(row.Cells(MainFluidRate.Index).Value)
                            Else
                                CalculatedLiquidRate = f2 * CDbl(row.Cells(LiquidRate.Index).Value)
                                ' The liquid rate is read from its cell as shown, and the new
                                ' water cut is applied to it.
                                FluidRate = CalculatedLiquidRate * (1.0# - BswFrac)
                            End If
                    End Select

                    ' Converts the water cut into a water-oil ratio. For example, 0.2 / 0.8 =
                    ' 0.25.
                    Water(i) = (BswFrac / (1.0# - BswFrac))
                    ' Gas stores the reciprocal of the oil rate. For example, an oil rate of 750
                    ' gives about 0.001333.
                    Gas(i) = 1.0 / FluidRate
                    Spare(i) = 0.0#

            End Select
        Next

        ' If the well is an injection well with injection already, then constrain the first IndeP to equal cumulative injection (because the program assumes the first IndepPoint is the pred start time)
        Select Case GUIWellSegment.ParentNetwork.NetworkType
            ' Each case only lowers the first point to the cumulative volume at prediction start
            ' and never raises it. For example, an X of 5,000,000 against a cumulative of
            ' 3,000,000 becomes 3,000,000.
            Case Network.NetworkTypeList.ftGasInjection
                If IndepPoints(0) > GUIWellSegment.CumGasInjAtPredStart Then IndepPoints(0) = GUIWellSegment.CumGasInjAtPredStart
            Case Network.NetworkTypeList.ftWaterInjection
                If IndepPoints(0) > GUIWellSegment.CumWaterInjAtPredStart Then IndepPoints(0) = GUIWellSegment.CumWaterInjAtPredStart
            Case Network.NetworkTypeList.ftProduction
                If IndepPoints(0) > GUIWellSegment.CumOilAtPredStart Then IndepPoints(0) = GUIWellSegment.CumOilAtPredStart
        End Select

        ' Spare is filled in the loop but is not passed on; the table is built from the other five
        ' arrays only.
        DataWellSegment.ProductionModel.AdjTable.SetUpFromArraysIndX(IndepPoints, Oil, Water, GORs, Gas)

    End Sub
    ''' <summary>
    ''' A paste can cover several columns, but only the column of the first attempted cell is used
    ''' as the priority column for every row.
    ''' </summary>
    Private Sub dgvAdjTable_CellsPasted(sender As Object, e As Controls.CellsPastedEventArgs) Handles dgvAdjTable.CellsPasted
        Try
            ' Check that at least one cell was pasted
            If e.CellsAttempted.Count = 0 Then Exit Sub
            Write_dgvAdjTable(e.CellsAttempted(0).ColumnIndex)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Both radio buttons share this handler. Each change fires once for the button losing its
    ''' check and once for the button gaining it, and the unchecked call exits early so the flag is
    ''' written only once.
    ''' </summary>
    Private Sub TGLRalwaysRadioButton_CheckedChanged(sender As Object, e As EventArgs) _
    Handles TGLRonlyBelowMaxRadioButton.CheckedChanged, TGLRalwaysRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, RadioButton).Checked Then Exit Sub

            If sender Is TGLRonlyBelowMaxRadioButton Then
                DataWellSegment.TGLRonlyBelowMaxLiftGas = True
            Else
                DataWellSegment.TGLRonlyBelowMaxLiftGas = False
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a non-modal form owned by this form. No completion events are raised because nothing
    ''' in the model changes here.
    ''' </summary>
    Private Sub AdjustableTableBehaviorButton_Click(sender As Object, e As EventArgs) Handles AdjustableTableBehaviorButton.Click
        Try
            Dim form As New AdjustableTableBehaviorForm
            form.Show(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Any text that is not numeric, empty text included, stores NaN rather than keeping the
    ''' previous value. e.Cancel is never set, so focus always leaves the box.
    ''' </summary>
    Private Sub OriginalOilDensityTextBox_Validating(sender As Object, e As CancelEventArgs) Handles OriginalOilDensityTextBox.Validating
        Try
            If IsNumeric(OriginalOilDensityTextBox.Text) Then
                DataWellSegment.APIatZeroCumOil = ConvertFromGuiStringToFieldUnits(OriginalOilDensityTextBox.Text, PhysicalQuantityList.Density)
            Else
                DataWellSegment.APIatZeroCumOil = Double.NaN
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub dDensity_dCumTextBox_Validating(sender As Object, e As CancelEventArgs) Handles dDensity_dCumTextBox.Validating
        Try
            If IsNumeric(dDensity_dCumTextBox.Text) Then
                ' After unit conversion the value is scaled by 0.000001. For example, an entry
                ' that converts to 5 is stored as 0.000005.
                DataWellSegment.delAPI_delCumOil = 0.000001 * ConvertFromGuiStringToFieldUnits(dDensity_dCumTextBox.Text, PhysicalQuantityList.ChangeOfDensityPerVolumeCumulative_SI)
            Else
                DataWellSegment.delAPI_delCumOil = Double.NaN
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' The typed name is looked up in the parent model, and the result of that lookup is stored as
    ''' the overriding project group.
    ''' </summary>
    Private Sub ProjectGroupOverridingComboBox_Validating(sender As Object, e As CancelEventArgs) Handles ProjectGroupOverridingComboBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            With GUIWellSegment
                .ProjectGroupOverriding = .ParentModel.ProjectGroupFoundFromName(ProjectGroupOverridingComboBox.Text, False)
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' As with the project group, the combo text is resolved through the parent model rather than
    ''' stored as a string.
    ''' </summary>
    Private Sub ActivityGroupComboBox_Validating(sender As Object, e As CancelEventArgs) Handles ActivityGroupComboBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            With GUIWellSegment
                .ActivityGroup = .ParentModel.ActivityGroupFoundFromName(ActivityGroupComboBox.Text, False)
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub ActivityGroupLinkComboBox_Validating(sender As Object, e As CancelEventArgs) Handles ActivityGroupLinkComboBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' Only the exact text "Link to Group Start" selects linkage to the group start. Any
            ' other text, including an empty box, selects linkage to the group end.
            If ActivityGroupLinkComboBox.Text = "Link to Group Start" Then
                DataWellSegment.CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupStart
            Else
                DataWellSegment.CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub CostTextBox_Validating(sender As Object, e As CancelEventArgs) Handles CostTextBox.Validating
        Try
            ' Cost is entered in millions, with no unit conversion. For example, 2.5 is stored as
            ' 2,500,000. Non-numeric text leaves Cost unchanged instead of setting NaN.
            If IsNumeric(CostTextBox.Text) Then DataWellSegment.Cost = CDbl(CostTextBox.Text) * 1000000.0
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub currencyComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles currencyComboBox.SelectedIndexChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' The combo text is stored as typed or selected, without checking it against a list.
            GUIWellSegment.CurrencyUnit = currencyComboBox.Text
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub CashFlowComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CashFlowComboBox.SelectedIndexChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' The cash flow is held by its display name, taken straight from the combo text.
            GUIWellSegment.CashFlowName = CashFlowComboBox.Text
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' All six buttons share this handler. The If chain tests which button is checked now, not
    ''' which one sent the event, so the single checked button decides the recipient.
    ''' </summary>
    Private Sub IncrementRadioButtons_CheckedChanged(sender As Object, e As EventArgs) _
    Handles IncrementToReservoirRadioButton.CheckedChanged, IncrementToNodeDirectWellsRadioButton.CheckedChanged,
            IncrementToNodeAllWellsRadioButton.CheckedChanged, IncrementToLowerWellsWithSameReservoirRadioButton.CheckedChanged,
            IncrementToSameParentNodeAndSameReservoirRadioButton.CheckedChanged, IncrementToSingleWellRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, RadioButton).Checked Then Exit Sub
            If IncrementToReservoirRadioButton.Checked Then GUIWellSegment.IncrementRecipient = Well.IncrementRecipients.Reservoir
            If IncrementToNodeAllWellsRadioButton.Checked Then GUIWellSegment.IncrementRecipient = Well.IncrementRecipients.NodeAllLowerWells
            If IncrementToNodeDirectWellsRadioButton.Checked Then GUIWellSegment.IncrementRecipient = Well.IncrementRecipients.NodeDirectDescendentWells
            If IncrementToLowerWellsWithSameReservoirRadioButton.Checked Then GUIWellSegment.IncrementRecipient = Well.IncrementRecipients.NodeAllLowerWellsWithSameReservoir
            If IncrementToSameParentNodeAndSameReservoirRadioButton.Checked Then GUIWellSegment.IncrementRecipient = Well.IncrementRecipients.NodeDirectDescendentWellsWithSameReservoir
            If IncrementToSingleWellRadioButton.Checked Then GUIWellSegment.IncrementRecipient = Well.IncrementRecipients.IndividualWell
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' A non-numeric entry stores NaN, the same rule used for the manifold pressure limit below.
    ''' </summary>
    Private Sub ThpLimitTextBox_Validating(sender As Object, e As CancelEventArgs) Handles ThpLimitTextBox.Validating
        Try
            If IsNumeric(ThpLimitTextBox.Text) Then
                DataWellSegment.ThpLimit = ConvertFromGuiStringToFieldUnits(ThpLimitTextBox.Text, PhysicalQuantityList.Pressure)
            Else
                DataWellSegment.ThpLimit = Double.NaN
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub BhpLimitTextBox_Validating(sender As Object, e As CancelEventArgs) Handles BhpLimitTextBox.Validating
        Try
            If IsNumeric(BhpLimitTextBox.Text) Then
                DataWellSegment.ManifoldPressureLimit = ConvertFromGuiStringToFieldUnits(BhpLimitTextBox.Text, PhysicalQuantityList.Pressure)
            Else
                DataWellSegment.ManifoldPressureLimit = Double.NaN
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub PressureDatumShiftTextBox_Validating(sender As Object, e As CancelEventArgs) Handles PressureDatumShiftTextBox.Validating
        Try
            If IsNumeric(PressureDatumShiftTextBox.Text) Then
                DataWellSegment.ReservoirWellDatumShift = ConvertFromGuiStringToFieldUnits(PressureDatumShiftTextBox.Text, PhysicalQuantityList.Pressure)
            Else
                ' Unlike the pressure limits, non-numeric text resets the datum shift to 0 rather
                ' than NaN.
                DataWellSegment.ReservoirWellDatumShift = 0
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' The oil and gas versions of each button map to the same setting. That setting lives in
    ''' MyFutureUserSettings, not on the well segment, so it affects more than this well.
    ''' </summary>
    Private Sub EnterRadioButtons_CheckedChanged(sender As Object, e As EventArgs) Handles _
                                                                                  EnterOnPlateauRadioButton.CheckedChanged, EnterPredictionStartRadioButton.CheckedChanged,
                                                                                  EnterOnPlateauRadioButton_Gas.CheckedChanged, EnterPredictionStartRadioButton_Gas.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, RadioButton).Checked Then Exit Sub
            If sender Is EnterOnPlateauRadioButton Or sender Is EnterOnPlateauRadioButton_Gas Then
                MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart = True
            Else
                MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart = False
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Each lookup button maps to an index variable on the profile table, and
    ''' TableLookupByOilOption is handled by the Else branch.
    ''' </summary>
    Private Sub TableLookupOptions_CheckedChanged(sender As Object, e As EventArgs) Handles _
            TableLookupByGasOption.CheckedChanged, TableLookupByOilOption.CheckedChanged,
            TableLookupByOpDaysOption.CheckedChanged, TableLookupByInjectionWater.CheckedChanged, TableLookupByInjectionGas.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, RadioButton).Checked Then Exit Sub
            If sender Is TableLookupByGasOption Then
                DataWellSegment.ProductionModel.TableFromProfile.SetIndexVariable(Module1.TableIndexVariables.ftProdGas)
            ElseIf sender Is TableLookupByOpDaysOption Then
                DataWellSegment.ProductionModel.TableFromProfile.SetIndexVariable(Module1.TableIndexVariables.ftOperatingDays)
            ElseIf sender Is TableLookupByInjectionGas Then
                DataWellSegment.ProductionModel.TableFromProfile.SetIndexVariable(Module1.TableIndexVariables.ftInjectionGas)
            ElseIf sender Is TableLookupByInjectionWater Then
                DataWellSegment.ProductionModel.TableFromProfile.SetIndexVariable(Module1.TableIndexVariables.ftInjectionWater)
            Else
                DataWellSegment.ProductionModel.TableFromProfile.SetIndexVariable(Module1.TableIndexVariables.ftOil)
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub AbandonmentOilRateTextBox_Validating(sender As Object, e As CancelEventArgs) Handles AbandonmentOilRateTextBox.Validating
        Try
            ' There is no IsNumeric guard here, so ConvertFromGuiStringToFieldUnits receives the
            ' raw text. If the conversion throws, the catch block below handles it.
            DataWellSegment.TopChoke.AbandonmentOilRate = ConvertFromGuiStringToFieldUnits(AbandonmentOilRateTextBox.Text, PhysicalQuantityList.LiquidVolume)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub AbandonmentGasRateTextBox_Validating(sender As Object, e As CancelEventArgs) Handles AbandonmentGasRateTextBox.Validating
        Try
            ' This conversion passes an extra argument of 1000, which the oil-rate conversion
            ' above does not.
            DataWellSegment.TopChoke.AbandonmentGasRate = ConvertFromGuiStringToFieldUnits(AbandonmentGasRateTextBox.Text, PhysicalQuantityList.GasVolume, 1000)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub ProfileType_Simple_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ProfileType_Increment_RadioButton.CheckedChanged, ProfileType_Infill_RadioButton.CheckedChanged, ProfileType_Simple_RadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, RadioButton).Checked Then Exit Sub
            If sender Is ProfileType_Simple_RadioButton Then
                GUIWellSegment.ProfileType = Well.ProfileTypes.Simple
            Else
                ' Throwing here leaves ProfileType unchanged. The catch block reports the message
                ' and raises the exception-handling completion events.
                If GUIWellSegment.HistoricalProductionExistsAtRunStart Then Throw New ApplicationException("This well has historical production or injection, so it cannot have an incremental or infill profile")
                If sender Is ProfileType_Infill_RadioButton Then
                    GUIWellSegment.ProfileType = Well.ProfileTypes.Infill
                Else
                    GUIWellSegment.ProfileType = Well.ProfileTypes.Increment
                End If
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub CalculateThpCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CalculateThpCheckBox.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' A checked box selects the VfpTable pressure calculation, and an unchecked box
            ' selects None.
            If CalculateThpCheckBox.Checked Then
                DataWellSegment.PressureCalcType = NodeProperties.PressureCalcTypes.VfpTable
            Else
                DataWellSegment.PressureCalcType = NodeProperties.PressureCalcTypes.None
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
End Class
