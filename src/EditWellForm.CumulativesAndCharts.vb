' Event handlers for the well editing form. They read the values typed or picked in its controls,
' convert them to field units and write them into the well segment objects GUIWellSegment and
' DataWellSegment. Almost every handler follows the same pattern: write the value, then call
' MyModelEntity.RaiseUserActionCompletionEvents(Me). On an exception it reports through
' ErrorsFromGUI and calls the WithExceptionHandling variant instead, so listeners are told in
' either case. Several handlers return early while m_Initialising or m_ReadingFormDataFromEntity
' is set, so that filling the controls from code does not write back into the entity. The chart
' handlers find charts in chartsCollection by their embedded host control and swap which one fills
' SplitContainer1.Panel1.
Imports FUTURE.Utilities
Imports TeeChart
Imports FUTURE.InteractiveChartForm


Partial Friend Class EditWellForm
    Inherits EditRunEntityForm

#Region "Cumulative values"

    ''' <summary>
    ''' One handler serves all three boxes and tells them apart by reference. No handler sets
    ''' e.Cancel, so focus always moves on and invalid text never blocks the user. Blank or
    ''' non-numeric text stores zero rather than keeping the old value.
    ''' </summary>
    Private Sub cumsAtStartTextBoxes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
        waterCumAtStartTextBox.Validating, oilCumAtStartTextBox.Validating,
        gasCumAtStartTextBox.Validating
        ' Cumulative at start of prediction (pred start).
        Try
            ' While this flag is set, typed values are ignored entirely: nothing is stored and no
            ' completion events are raised.
            If GUIWellSegment.ReadCumsAtPredStartFromHistFlag Then Exit Sub
            If sender Is oilCumAtStartTextBox Then
                ' IsNumeric is False for empty text, so clearing the box takes the zero branch
                ' below.
                If IsNumeric(oilCumAtStartTextBox.Text) Then
                    ' The converted oil value is multiplied by 10^6 before it is stored, so an
                    ' entry converting to 2.5 is stored as 2,500,000. The gas value below is
                    ' scaled by the same multipliers the box is shown with (Bscf to Mscf).
                    GUIWellSegment.CumulativeOil(0) = 10 ^ 6 * ftCDbl(ConvertFromGuiStringToFieldUnits(oilCumAtStartTextBox.Text, PhysicalQuantityList.ftOil))
                Else
                    GUIWellSegment.CumulativeOil(0) = 0 ' so that it's greater than past cum at start.
                End If
            End If

            If sender Is gasCumAtStartTextBox Then
                If IsNumeric(gasCumAtStartTextBox.Text) Then
                    ' Exactly one of the produced and injected gas slots at index 0 receives the
                    ' value, and the other is set to zero. So on an injection network, typing a
                    ' value also clears any produced-gas value left from earlier.
                    If GUIWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                        GUIWellSegment.CumulativeProducedGas(0) = ftCDbl(ConvertFromGuiStringToFieldUnits(gasCumAtStartTextBox.Text, PhysicalQuantityList.ftGas, 1000000000.0, 1000000.0))
                        GUIWellSegment.CumulativeGasInj(0) = 0
                    Else
                        GUIWellSegment.CumulativeProducedGas(0) = 0
                        GUIWellSegment.CumulativeGasInj(0) = ftCDbl(ConvertFromGuiStringToFieldUnits(gasCumAtStartTextBox.Text, PhysicalQuantityList.ftGas, 1000000000.0, 1000000.0))
                    End If
                Else
                    GUIWellSegment.CumulativeProducedGas(0) = 0
                    GUIWellSegment.CumulativeGasInj(0) = 0 ' so that it's greater than past cum at start.
                End If
            End If

            If sender Is waterCumAtStartTextBox Then
                If IsNumeric(waterCumAtStartTextBox.Text) Then
                    If GUIWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                        ' Oil and water are both multiplied by 10^6 after conversion, but gas is
                        ' not. Gas instead passes its own two multipliers to the converter.
                        GUIWellSegment.CumulativeWater(0) = 10 ^ 6 * ftCDbl(ConvertFromGuiStringToFieldUnits(waterCumAtStartTextBox.Text, PhysicalQuantityList.ftWater))
                    Else
                        ' Unlike gas, water writes only the array that matches the network type.
                        ' The other array keeps whatever value it already held.
                        GUIWellSegment.CumulativeWaterInj(0) = 10 ^ 6 * ftCDbl(ConvertFromGuiStringToFieldUnits(waterCumAtStartTextBox.Text, PhysicalQuantityList.ftWater))
                    End If
                Else
                    ' Non-numeric water text zeroes only the array for the current network type,
                    ' mirroring the numeric branch above.
                    If GUIWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                        GUIWellSegment.CumulativeWater(0) = 0 ' so that it's greater than past cum at start.
                    Else
                        GUIWellSegment.CumulativeWaterInj(0) = 0
                    End If

                End If
            End If

            ' Completion events are raised once, whichever of the three boxes was validated.
            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ' The same catch pattern is used by every model-editing handler in this file. It first
            ' shows the error, then raises completion events through the exception-tolerant
            ' variant so the form and model stay in step.
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Handles rate constraints and power settings, and dispatches on the control's Name string
    ''' rather than its reference. Non-numeric or blank text is replaced by Nothing before
    ''' conversion, so the converter decides what such an entry stores.
    ''' </summary>
    Private Sub numericTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles _wf1_maxrates_1.Validating, _wf1_maxrates_2.Validating, _wf1_maxrates_3.Validating, _wf1_maxrates_6.Validating, _wf1_maxrates_5.Validating, _wf1_maxrates_4.Validating, _
    powerForTotalGasTextBox.Validating, powerForOilTextBox.Validating, PowerForWaterTextBox.Validating, powerForLiftGasTextBox.Validating, powerForInjWaterTextBox.Validating, powerForInjGasTextBox.Validating,
    powerBaseLoadTextBox.Validating
        Try

            Dim newString As String

            Dim senderTb As TextBox = DirectCast(sender, TextBox)
            If IsNumeric(senderTb.Text) Then
                newString = senderTb.Text
            Else
                newString = Nothing
            End If

            With DataWellSegment
                ' A sender whose Name matches no case writes nothing, but completion events are
                ' still raised. The cases depend on every handled control having a distinct Name.
                Select Case senderTb.Name
                    Case _wf1_maxrates_1.Name
                        ' All three liquid-rate constraints use ftLiquidRate with both multipliers
                        ' at 1.
                        .OilConstraint = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftLiquidRate, 1, 1)

                    Case _wf1_maxrates_2.Name
                        .WaterConstraint = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftLiquidRate, 1, 1)

                    Case _wf1_maxrates_3.Name
                        .LiquidConstraint = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftLiquidRate, 1, 1)

                    Case _wf1_maxrates_4.Name
                        ' The three gas-rate constraints pass 10^3 as the first multiplier, where
                        ' the liquid rates pass 1. The second multiplier stays 1.
                        .TotalGasConstraint = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftGasRate, 10 ^ 3, 1)

                    Case _wf1_maxrates_5.Name
                        .LiftGasConstraint = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftGasRate, 10 ^ 3, 1)

                    Case _wf1_maxrates_6.Name
                        .ProdGasConstraint = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftGasRate, 10 ^ 3, 1)

                    Case powerBaseLoadTextBox.Name
                        ' The base load uses ftPower, while the per-fluid terms use ftUnitPower
                        ' for liquids and ftUnitPowerGas for gases. Each per-fluid term is set
                        ' individually on PowerUsedPerFluid.
                        .PowerUsedConstant = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftPower, 1, 1)

                    Case powerForOilTextBox.Name
                        .PowerUsedPerFluid.Oil = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftUnitPower, 1, 1)

                    Case PowerForWaterTextBox.Name
                        .PowerUsedPerFluid.Water = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftUnitPower, 1, 1)

                    Case powerForTotalGasTextBox.Name
                        .PowerUsedPerFluid.TotalGas = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftUnitPowerGas, 1, 1)

                    Case powerForLiftGasTextBox.Name
                        .PowerUsedPerFluid.LiftGas = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftUnitPowerGas, 1, 1)

                    Case powerForInjWaterTextBox.Name
                        .PowerUsedPerFluid.InjectionWater = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftUnitPower, 1, 1)

                    Case powerForInjGasTextBox.Name
                        .PowerUsedPerFluid.InjectionGas = ConvertFromGuiStringToFieldUnits(newString, PhysicalQuantityList.ftUnitPowerGas, 1, 1)
                End Select

            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

#Region "Table production model" ' Wells with a table profile or adjustable table.

    ''' <summary>
    ''' The name applies only to a fixed table built from a profile. It is ignored unless the model
    ''' type is Table and the table is not adjustable.
    ''' </summary>
    Private Sub wf2_entityName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tableEntityNameCombo.SelectedIndexChanged
        ' Selecting a table name from the combo box changes the table name
        Try
            If _
                m_Initialising _
                Or m_ReadingFormDataFromEntity _
                Then Exit Sub
            ' VB's Or evaluates both operands, so ProductionModel is read twice and must not be
            ' Nothing even when the first test already decides the result.
            If DataWellSegment.ProductionModel.ProductionModelType <> ProductionModel.ProductionModelTypes.Table Or DataWellSegment.ProductionModel.TableIsAdjustable Then Exit Sub
            DataWellSegment.ProductionModel.TableFromProfile.EntityName = tableEntityNameCombo.Text

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub AdjustableTablePointsBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles AdjustableTablePointsBox.Validating
        Try
            With DataWellSegment
                ' Non-numeric text leaves the stored point count unchanged. Numeric text is
                ' assigned as a String and relies on VB's implicit conversion to the property's
                ' type.
                If IsNumeric(AdjustableTablePointsBox.Text) Then
                    .ProductionModel.AdjTable.NumberOfAdjustablePoints = AdjustableTablePointsBox.Text
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Declared with EventArgs and not CancelEventArgs; VB's relaxed delegate binding still accepts
    ''' it for Validating. There is no initialisation guard here, so the value is written whenever
    ''' the box is validated.
    ''' </summary>
    Private Sub wf1_weight_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles wf1_weight.Validating
        Try
            ' Uses the same TextToNumericVar arguments (1, Double.NaN) as the abandonment water
            ' cut. The multiplier boxes pass 1 as the last argument instead.
            DataWellSegment.ShareOfReservoirProductionUserSpecified() = TextToNumericVar(Me.wf1_weight.Text, 1, Double.NaN)

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub honourTableShutInPeriodsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles honourTableShutInPeriodsCheckBox.CheckedChanged
        Try
            If _
               m_Initialising _
                Or m_ReadingFormDataFromEntity _
                Then Exit Sub
            ' The checkbox state is copied straight to TableFromProfile, whatever the current
            ' production model type is.
            DataWellSegment.ProductionModel.TableFromProfile.HonourShutInPeriods = honourTableShutInPeriodsCheckBox.Checked

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub ControllablePressureDropCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ControllablePressureDropCheckBox.CheckedChanged
        Try
            If _
              m_Initialising _
               Or m_ReadingFormDataFromEntity _
               Then Exit Sub
            ' This setting lives on TopChoke rather than on the production model, even though its
            ' checkbox is handled in the table region.
            DataWellSegment.TopChoke.ControllablePressureDrop = ControllablePressureDropCheckBox.Checked

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

#End Region

#Region "Initial Conditions"
    Private Sub ProjectsComboBox_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ProjectsComboBox.Validating
        Try
            If _
               m_Initialising _
                Or m_ReadingFormDataFromEntity _
                Then Exit Sub

            With GUIWellSegment
                ' Stores whatever the name lookup returns for the typed text, with False as the
                ' lookup's second argument.
                .Project = .ParentModel.ProjectFoundFromName(Me.ProjectsComboBox.Text, False)
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub wf1_pi_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles wf1_pi.Validating
        Try
            With DataWellSegment
                ' Blank or whitespace-only text stores a PI of 10^20 rather than zero. Any other
                ' text, numeric or not, goes to the converter.
                If Trim(wf1_pi.Text) <> "" Then
                    ' Gas PI units, with 10^3 as the first multiplier, apply on a gas-injection
                    ' network or for a GasOnly model; all other cases use liquid PI. Or evaluates
                    ' both sides, so Well.ParentNetwork and ProductionModel must both be
                    ' reachable.
                    If .Well.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Or .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
                        .InitialLiquidPI = ConvertFromGuiStringToFieldUnits(Me.wf1_pi.Text, PhysicalQuantityList.ftGasPI, 10 ^ 3, 1)
                    Else
                        .InitialLiquidPI = ConvertFromGuiStringToFieldUnits(Me.wf1_pi.Text, PhysicalQuantityList.ftPI, 1, 1)
                    End If
                Else
                    .InitialLiquidPI = 10 ^ 20
                End If
            End With


            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub tubingNameTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tubingNameTextBox.Validating
        Try

            ' The whole text is passed as the pipeline's long name, and the segment builds its
            ' tubing from it.
            DataWellSegment.CreatePipelineFromLongName(tubingNameTextBox.Text)

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub wf1_watercut_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles wf1_watercut.Validating
        Try
            ' Watercut now moved to choke
            DataWellSegment.TopChoke.AbandonmentWaterCut = TextToNumericVar(
                Me.wf1_watercut.Text, 1, Double.NaN)

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub wf1_gor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles wf1_gor.Validating
        Try

            ' Uses ftGOR with both multipliers at 1, the same conversion as the gas-lift TGLR
            ' target.
            DataWellSegment.TopChoke.AbandonmentPGOR =
                 ConvertFromGuiStringToFieldUnits(wf1_gor.Text, PhysicalQuantityList.ftGOR, 1, 1)

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub GasLiftTargetTGLRbox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GasLiftTargetTGLRbox.Validating
        Try
            DataWellSegment.TGLRConstraint() _
                   = ConvertFromGuiStringToFieldUnits(Me.GasLiftTargetTGLRbox.Text, PhysicalQuantityList.ftGOR, 1, 1)

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub multiplierTextboxes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
    ValueMultiplierTextBox.Validating, reservesMultiplierTextBox.Validating, ratesMultiplierTextbox.Validating
        Try
            ' Dispatch is by reference. Any sender other than the rates and reserves boxes falls
            ' through to ValueMultiplier.
            If sender Is ratesMultiplierTextbox Then
                DataWellSegment.RateMultiplier() = TextToNumericVar(Me.ratesMultiplierTextbox.Text, 1, 1)
            ElseIf sender Is reservesMultiplierTextBox Then
                DataWellSegment.ReservesMultiplier() = TextToNumericVar(Me.reservesMultiplierTextBox.Text, 1, 1)
            Else
                DataWellSegment.ValueMultiplier() = TextToNumericVar(Me.ValueMultiplierTextBox.Text, 1, 1)
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub ProductionDatePicker_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OnstreamDatePicker.Validating
        Try
            If m_Initialising _
  Or m_ReadingFormDataFromEntity _
  Then Exit Sub

            With DataWellSegment
                ' The on-stream date is written to TerminationDate only when the segment has no
                ' ImplementationWork and no historical production exists at run start; otherwise
                ' the pick is ignored but events still fire. AndAlso skips the history check
                ' whenever ImplementationWork is set.
                If .ImplementationWork Is Nothing AndAlso
                    Not GUIWellSegment.HistoricalProductionExistsAtRunStart Then .TerminationDate = OnstreamDatePicker.Value
            End With 'WellProperties

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button being cleared as well as the one being set. For example,
    ''' switching from Standard to Specified raises two events, and only the Specified one passes
    ''' the rb.Checked test, so the join option is written and completion is raised once.
    ''' </summary>
    Private Sub TableJointOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TableJoinStandardRadioButton.CheckedChanged, TableJoinSpecifiedRadioButton.CheckedChanged
        Try
            If _
               m_Initialising _
                Or m_ReadingFormDataFromEntity _
                Then Exit Sub
            Dim rb As RadioButton = DirectCast(sender, RadioButton)
            If rb.Checked Then
                With DataWellSegment.ProductionModel.TableFromProfile
                    If rb Is TableJoinStandardRadioButton Then
                        DataWellSegment.ProductionModel.TableFromProfile.JoinOption = TableFromDbProfile.TableJoinOptions.StandardJoin
                    ElseIf rb Is TableJoinSpecifiedRadioButton Then
                        DataWellSegment.ProductionModel.TableFromProfile.JoinOption = TableFromDbProfile.TableJoinOptions.SpecifyPoints
                    End If

                    ' Completion events are raised only on the branch where a button became
                    ' checked.
                    MyModelEntity.RaiseUserActionCompletionEvents(Me)

                End With 'DataWellSegment.ProductionModel.TableFromProfile

            End If

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub JoinCumText_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles JoinTableCumText.Validating, JoinHistoryCumText.Validating
        Try
            Dim tb As TextBox = DirectCast(sender, TextBox)
            Dim newValue As Double
            ' The index variable picks the conversion. Produced or injected gas uses ftGas with
            ' multipliers 10^9 and 10^6, operating days are stored unconverted (an entry of 365
            ' stores 365), and any other index uses ftLiquid with 10^6 and 10^6.
            If DataWellSegment.ProductionModel.Table.IndexVariable = TableIndexVariables.ftProdGas _
                 Or DataWellSegment.ProductionModel.Table.IndexVariable = TableIndexVariables.ftInjectionGas Then
                ' The text is passed through ftCDbl before conversion in the gas and liquid
                ' branches, unlike the other handlers, which pass the raw string.
                newValue = ConvertFromGuiStringToFieldUnits(ftCDbl(tb.Text), PhysicalQuantityList.ftGas, 10 ^ 9, 10 ^ 6)
            ElseIf DataWellSegment.ProductionModel.Table.IndexVariable = TableIndexVariables.ftOperatingDays Then
                newValue = ftCDbl(tb.Text)
            Else
                newValue = ConvertFromGuiStringToFieldUnits(ftCDbl(tb.Text), PhysicalQuantityList.ftLiquid, 10 ^ 6, 10 ^ 6)
            End If
            ' The index variable is read from ProductionModel.Table, but the result is written to
            ' TableFromProfile. Any sender other than the table box sets the historical
            ' cumulative.
            If tb Is JoinTableCumText Then
                DataWellSegment.ProductionModel.TableFromProfile.JoinTableCumulative = newValue
            Else
                DataWellSegment.ProductionModel.TableFromProfile.JoinHistoricalCumulative = newValue
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

#End Region ' Initial Conditions

#Region "Charts"


    ''' <summary>
    ''' Setting this swaps which chart fills SplitContainer1.Panel1. Layout is suspended so that the
    ''' re-parenting and mode changes are laid out once at the end.
    ''' </summary>
    Public Property mainChart As InteractiveChartForm
        Get
            Return m_mainChart
        End Get
        Set(value As InteractiveChartForm)
            ' Reassigning the current chart does nothing and leaves its mode and host untouched.
            If value Is m_mainChart Then Exit Property
            Me.SuspendLayout()
            If m_mainChart IsNot Nothing Then
                'find the associated panel
                Dim oldPanel = m_mainChart.HostControlWhenEmbedded

                If oldPanel IsNot Nothing Then
                    ' The outgoing chart's host moves into the slot the incoming chart is leaving,
                    ' so the two charts trade places. This must run before the new host is moved:
                    ' afterwards its Parent would already be Panel1.
                    oldPanel.Parent = value.HostControlWhenEmbedded.Parent
                    m_mainChart.DisplayModeWhenEmbedded = InteractiveChartForm.DisplayModes.SimplifiedChart
                End If
            End If

            m_mainChart = value
            ' On the first assignment there is no previous chart, so the new host is simply placed
            ' in Panel1 and nothing is swapped.
            m_mainChart.HostControlWhenEmbedded.Parent = SplitContainer1.Panel1
            MainChartBottomPanel.SendToBack()
            m_mainChart.DisplayModeWhenEmbedded = InteractiveChartForm.DisplayModes.FullChart

            Me.ResumeLayout()
        End Set
    End Property


    ''' <summary>
    ''' A linear search of chartsCollection that returns the first chart whose embedded host is the
    ''' given control. It returns Nothing for a Nothing host or when no chart matches.
    ''' </summary>
    Private Function GetAssociatedChartForm(hostControl As Control) As InteractiveChartForm
        ' find the chart that's hosted in the specified panel
        If hostControl Is Nothing Then Return Nothing

        For Each chart In chartsCollection
            ' the control that's the parent of the chart when embedded 
            If chart.HostControlWhenEmbedded Is hostControl Then Return chart
        Next

        Return Nothing
    End Function

    Private Sub UndockChartButton_Click(sender As Object, e As EventArgs) Handles UndockChartButton.Click
        Try
            ' Clearing Embedded detaches the main chart from the form; the chart form itself
            ' handles how it is then shown.
            mainChart.Embedded = False
        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' A chart's embedded host is found as a sibling of the clicked button: the first sibling whose
    ''' exact type is Label and that hosts some chart. Subclasses of Label do not match the GetType
    ''' comparison. If no sibling qualifies, the click does nothing.
    ''' </summary>
    Private Sub UndockButton_Click(sender As Object, e As EventArgs) Handles UndockButton1.Click, UndockButton2.Click, UndockButton3.Click, UndockButton4.Click
        Try
            'find the chart that's hosted in the specified panel
            Dim button As Button = DirectCast(sender, Button)
            Dim chart As InteractiveChartForm
            For Each ctrl As Control In button.Parent.Controls
                If ctrl.GetType Is GetType(Label) Then
                    chart = GetAssociatedChartForm(ctrl)
                    If chart Is Nothing Then Continue For
                    ' The chart handlers raise no completion events, because they change only the
                    ' display and not the well data.
                    chart.Embedded = False
                    Exit For
                End If
            Next

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
        End Try
    End Sub

    Private Sub EditChartButton_Click(sender As Object, e As EventArgs) Handles EditChartButton.Click
        Try
            ' Opens the chart editor as a modal dialog, so the form waits until the editor closes.
            mainChart.ShowChartEditorModal() 'Chart only
        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
        End Try
    End Sub

    Private Sub EnlargeButton_Click(sender As Object, e As EventArgs) Handles EnlargeButton1.Click, EnlargeButton2.Click, EnlargeButton3.Click, EnlargeButton4.Click
        Try
            'find the chart that's hosted in the specified panel
            Dim button As Button = DirectCast(sender, Button)
            Dim chart As InteractiveChartForm
            For Each ctrl As Control In button.Parent.Controls
                If ctrl.GetType Is GetType(Label) Then
                    chart = GetAssociatedChartForm(ctrl)
                    If chart Is Nothing Then Continue For
                    ' Assigning through the mainChart property swaps this chart into Panel1 and
                    ' moves the previous main chart into this chart's panel. If the found chart is
                    ' already the main chart, the setter returns early and nothing changes.
                    mainChart = chart
                    Exit For
                End If
            Next

        Catch ex As Exception
            ErrorsFromGUI(ShowMessageBoxWithError:=True, ex:=ex)
        End Try
    End Sub


#End Region   'Charts

End Class 'EditWellForm
