' Connects the well form's decline-curve controls to the well's production model in both
' directions. The radio-button, check-box and validation handlers write the user's choice into the
' decline models of DataWellSegment, refit the curve where needed, and then raise the user-action
' completion events. Each handler stops early while the form is initialising or reading from the
' entity, so values loaded into the controls are not written back. FillInDeclineURandD_GasRate
' works the other way: it positions the gas decline model and writes its UR, decline rate and
' reserves into labels and a text box. SetModelEntity_EntitySpecificPortion refreshes material
' balances, combo boxes, the list of neighbouring wells used for comparison declines, and the
' chart forms, while WellPropertiesForOtherDeclines caches those neighbours' properties for the
' active scenario.
Partial Friend Class EditWellForm
    Inherits EditRunEntityForm

#Region "Properties"
    ''' <summary>
    ''' In WriteOilRateURandPredictionStartToDeclineModel this text is read in one of two ways. When
    ''' UserInputsDeclineRateNotUR is set, it is a nominal decline rate per year, divided by 365.25.
    ''' Otherwise it is an oil UR, multiplied by 1,000,000 before unit conversion.
    ''' </summary>
    Public WithEvents urOrDeclineRateTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The four cut-equation buttons share optionCurveTypeCut_CheckedChanged, which sets the cut
    ''' model's Equation to match the sender.
    ''' </summary>
    Public WithEvents optionExponentialCut As System.Windows.Forms.RadioButton
    Public WithEvents optionHyperbolicCut As System.Windows.Forms.RadioButton
    Public WithEvents optionHarmonicCut As System.Windows.Forms.RadioButton
    Public WithEvents optionCcurveCut As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Its Left, added to WcStartOptionBox.Left, positions the liquid-rate group boxes in
    ''' SetModelEntity_EntitySpecificPortion.
    ''' </summary>
    Public WithEvents cutDeclineFrame As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These three GOR-at-start buttons share GorStartOptions_CheckedChanged, and each one maps to
    ''' a ParameterSpecification value.
    ''' </summary>
    Public WithEvents gorAtStartUserSpecifiedOption As System.Windows.Forms.RadioButton
    Public WithEvents gorAtStartLastWellTestOption As System.Windows.Forms.RadioButton
    Public WithEvents gorAtStartLastHistoricalOption As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' optionGasDecline and optionFGLR, together with optionGorTrend, choose GasOptionWithDecline
    ''' in optionFGLR_CheckedChanged.
    ''' </summary>
    Public WithEvents optionGasDecline As System.Windows.Forms.RadioButton
    Public WithEvents optionFGLR As System.Windows.Forms.RadioButton
#End Region

    ''' <summary>
    ''' Changes the gas model as well as reading it: MoveToPointOnCurves_CumHC leaves the model's
    ''' current point at the plateau end or at prediction start, and the decline rate shown is the
    ''' one at that point.
    ''' </summary>
    Private Sub FillInDeclineURandD_GasRate()

        'This method sets up the gas decline type radio buttons
        'and fills in the UR and Decline values

        Dim d_Nominal_PerOperatingYear As Double, urToInput As Double, res As Double

        Dim URString As String
        Dim GasRateCutoffString As String

        Dim predStartIsPastPlateauEnd As Boolean

        Dim gasModel As DeclineModel_Gas = DataWellSegment.ProductionModel.GasDeclineModel

        'Block on events as from here we change the model data based on values in the GUI.
        Dim blockingCounter As Integer = 0
        ' Setting Text on the controls below could otherwise fire handlers that write the GUI
        ' values back into the model while it is being read. The counter is handed back to
        ' UnblockMyEvents at the end.
        BlockMyEvents(blockingCounter)

        ' With the no-cut-off option, UR is the technical UR. Otherwise it is the UR down to the
        ' model's abandonment cut-off rate.
        If NoCutOffsOption_GasRate.Checked Then
            urToInput = gasModel.TechnicalUR
        Else
            urToInput = gasModel.URwithCutOff(gasModel.CutOff)
        End If
        ' Reserves are UR minus the cumulative at prediction start, clamped at zero; for example,
        ' UR 50e9 with 60e9 already produced gives reserves of 0.
        res = urToInput - gasModel.CumHydrocarbonAtPredictionStart
        If res < 0 Then res = 0
        ' Both parts of the Or are evaluated. In either case the model moves to the plateau end,
        ' and predStartIsPastPlateauEnd then chooses the "at plateau end" label wording.
        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart _
                Or gasModel.CumHydrocarbonAtPredictionStart < gasModel.CumHydrocarbonAtPlateauEnd Then
            predStartIsPastPlateauEnd = True
            gasModel.MoveToPointOnCurves_CumHC(gasModel.CumHydrocarbonAtPlateauEnd)
        Else
            predStartIsPastPlateauEnd = False
            gasModel.MoveToPointOnCurves_CumHC(gasModel.CumHydrocarbonAtPredictionStart)
        End If
        ' Read only after the move above, so the rate belongs to the chosen point on the curve.
        d_Nominal_PerOperatingYear = gasModel.d_Nominal_PerOperatingYear
        ' The cut-off is converted to GUI units, scaled from peak rates to chart rates and
        ' formatted to four significant figures. The same string is used in the UR label and the
        ' cut-off option text.
        GasRateCutoffString = (ConvertFromFieldToGuiUnitsDbl(gasModel.CutOff, PhysicalQuantityList.ftGasRate, 0.001, 1.0#) _
                               * DataWellSegment.FactorToConvertFromPeakRatesToChartRates).ToString("G4")
        If GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR Then
            ' The decline rate is shown with no unit change (ftOther with factors of 1), as a
            ' fraction per year.
            urOrDeclineGasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(d_Nominal_PerOperatingYear, PhysicalQuantityList.ftOther, 1.0#, 1.0#)
            If predStartIsPastPlateauEnd Then
                gasUrOrDeclineLabel.Text = "Gas-rate nominal Decline Rate (d)" _
                    & " at plateau end (fraction per year)"
            Else
                gasUrOrDeclineLabel.Text = "Gas-rate nominal Decline Rate (d)" _
                    & " at prediction start (fraction per year)"
            End If
            ' In decline-rate mode the summary label shows the UR to three significant figures,
            ' with a B sm³ or B scf suffix chosen by UnitsLabel.IsMetric.
            URString = "UR = " & ConvertFromFieldToGuiUnitsDbl(urToInput * 0.000001, PhysicalQuantityList.ftGasCumulative, 0.001, 1.0#).ToString("G3")
            If UnitsLabel.IsMetric Then
                URString = URString & " B sm³"
            Else
                URString = URString & " B scf"
            End If
        Else
            ' In UR mode the text box holds the UR, and the label says which gas rate the UR is
            ' taken down to.
            urOrDeclineGasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(urToInput, PhysicalQuantityList.ftGasCumulative, 0.000000001, 0.000001)
            If NoCutOffsOption_GasRate.Checked Then
                ' With no cut-off, only the harmonic equation gets a nonzero end rate in the label
                ' (1, or 0.0283 in metric). Every other equation is labelled as recovering to 0.
                If gasModel.Equation <> DeclineModel.DeclineEquation.ftHarmonic Then
                    gasUrOrDeclineLabel.Text = "Gas ultimate recovery (UR) to 0"
                Else
                    If UnitsLabel.IsMetric Then
                        gasUrOrDeclineLabel.Text = "Gas ultimate recovery (UR) to 0.0283"
                    Else
                        gasUrOrDeclineLabel.Text = "Gas ultimate recovery (UR) to 1"
                    End If
                End If
            Else
                gasUrOrDeclineLabel.Text = "Gas ultimate recovery (UR) to " & GasRateCutoffString
            End If
            gasUrOrDeclineLabel.Text = gasUrOrDeclineLabel.Text & " " & UnitsLabel.GasRateInChart
            If UnitsLabel.IsMetric Then
                gasUrOrDeclineLabel.Text = gasUrOrDeclineLabel.Text & " (B sm³)"
            Else
                gasUrOrDeclineLabel.Text = gasUrOrDeclineLabel.Text & " (B scf)"
            End If
            ' Whichever quantity is not in the text box goes into the summary label, so in UR mode
            ' the nominal decline rate is shown there.
            URString = "Nominal Decline, d ="
            URString = URString & " " & ConvertFromFieldToGuiUnitsDbl(d_Nominal_PerOperatingYear, PhysicalQuantityList.ftOther, 1.0#, 1.0#).ToString("G3") _
                       & " per year"
        End If
        ' Reserves are always added on a second line, scaled by 1e-6 before conversion in the same
        ' way as the UR figure.
        URString = URString & vbLf & "Reserves = " & ConvertFromFieldToGuiUnitsDbl(res / 1000000, PhysicalQuantityList.ftGasCumulative, 0.001, 1.0#).ToString("G3")
        If UnitsLabel.IsMetric Then
            URString = URString & " B sm³"
        Else
            URString = URString & " B scf"
        End If
        GasReservesRateLabel.Text = URString
        ' Clears only the local reference; the production model still holds the gas model.
        gasModel = Nothing

        ' Keeps the cut-off radio button caption in step with the cut-off value shown in the UR
        ' label.
        CutOffOption_GasRate.Text = "To abandonment gas rate (" & GasRateCutoffString & ")"


        'Unblock events
        UnblockMyEvents(blockingCounter)

    End Sub

#Region "WellPropertiesForOtherDeclines As List(Of WellProperties)"
    ''' <summary>
    ''' Rebuilt lazily. When the cached scenario is not the same object as ActiveScenario, the list
    ''' is recomputed. UpdateWellsForOtherDeclines sets the cached scenario to Nothing, which forces
    ''' a rebuild on the next read.
    ''' </summary>
    Friend ReadOnly Property WellPropertiesForOtherDeclines() As List(Of WellProperties)
        Get
            If m_ScenarioOfWellPropertiesForOtherDeclines IsNot ActiveScenario Then UpdateWellPropertiesForOtherDeclines()
            Return m_WellPropertiesForOtherDeclines
        End Get
    End Property
    ''' <summary>
    ''' The list keeps one WellProperties per entry in WellsForOtherDeclines, in the same order.
    ''' Recording the scenario before the loop makes later reads return the cache until the scenario
    ''' changes.
    ''' </summary>
    Private Sub UpdateWellPropertiesForOtherDeclines()
        'Copy a bunch of WellProperties from a bunch of wells.
        Dim wellProp As WellProperties
        m_WellPropertiesForOtherDeclines.Clear()
        m_ScenarioOfWellPropertiesForOtherDeclines = ActiveScenario
        For Each wel As Well In WellsForOtherDeclines
            ' Indexes the well by the recorded scenario to get that well's properties for the
            ' scenario.
            wellProp = wel(m_ScenarioOfWellPropertiesForOtherDeclines)
            m_WellPropertiesForOtherDeclines.Add(wellProp)
        Next
    End Sub
    ''' <summary>
    ''' Picks a window of up to NumberOfOtherDeclinesInChart entries around the current well in
    ''' GUIEntities, leaving out the current well, to draw as comparison declines.
    ''' </summary>
    Private Sub UpdateWellsForOtherDeclines()
        WellsForOtherDeclines.Clear()
        m_ScenarioOfWellPropertiesForOtherDeclines = Nothing

        Dim maxWells = MyFutureUserSettings.NumberOfOtherDeclinesInChart
        Dim indexOfCurrentWell = GUIEntities.IndexOf(GUIWellSegment)
        Dim firstIndex, lastIndex As Integer
        ' Count - 1 is the number of other wells. If it fits within maxWells, every entity apart
        ' from the current one is taken.
        If GUIEntities.Count - 1 <= maxWells Then
            firstIndex = 0
            lastIndex = GUIEntities.Count - 1
        Else
            Dim max = GUIEntities.Count - 1
            ' Rounds the "before" share up: maxWells 5 gives 2, then 3 because 2*2 < 5, which
            ' leaves 2 after.
            Dim numberOfWellsBefore = maxWells \ 2
            If numberOfWellsBefore * 2 < maxWells Then numberOfWellsBefore += 1
            Dim numberOfWellsAfter = maxWells - numberOfWellsBefore
            firstIndex = indexOfCurrentWell - numberOfWellsBefore
            lastIndex = indexOfCurrentWell + numberOfWellsAfter
            ' A window that runs off one end is slid inward, keeping its width. With 10 entities,
            ' maxWells 5 and the current index 1, the bounds -2..3 become 0..5, giving indices
            ' 0,2,3,4,5.
            If firstIndex < 0 Then
                lastIndex += 0 - firstIndex
                firstIndex = 0
            ElseIf lastIndex > max Then
                firstIndex += max - lastIndex
                lastIndex = max
            End If
        End If
        For i As Integer = firstIndex To indexOfCurrentWell - 1
            ' The cast needs every entity in the window to be a Well. The two loops skip
            ' indexOfCurrentWell itself.
            WellsForOtherDeclines.Add(CType(GUIEntities.Item(i), Well))
        Next
        For i As Integer = indexOfCurrentWell + 1 To lastIndex
            WellsForOtherDeclines.Add(CType(GUIEntities.Item(i), Well))
        Next
    End Sub
#End Region


#Region "Setting the Details on the Form"
    ''' <summary>
    ''' Sets up the Form's controls for a specific instance of WellData.
    ''' </summary>
    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
        ' With no well segment loaded there is nothing to show, so the controls stay as they are.
        If GUIWellSegment Is Nothing Then Exit Sub
        AutoScaleOnWellChangeCheckBox.Checked = FutureApp.AutoScaleDeclineChartsOnChangeOfWell
        SwapCurvesWithScenarioCheckBox.Checked = FutureApp.SwapDeclineCurvesWithScenarioChange
        '1. Clear down form
        Dim hist = GUIWellSegment.HistoricalProductionProfile
        ' Each scenario's material balance is reinitialised, ignoring inter-tank flows, and
        ' updated before the labels and charts are refreshed from it.
        For Each ms As ReservoirProperties In GUIWellSegment.ParentReservoir.ScenarioEntities
            Dim mb = ms.MaterialBalance
            mb.Initialise_IgnoringInterTankFlows()
            mb.Update()
        Next
        UpdateFormLabels()
        SetUpComboBoxes()
        ' Rebuilds the neighbour list and also invalidates the cached
        ' WellPropertiesForOtherDeclines.
        UpdateWellsForOtherDeclines()
        SetUpReservoirComboBox()
        SetUpParentNodeComboBox()
        ' Lines up the liquid-rate group boxes with the water-cut start options inside
        ' cutDeclineFrame.
        LiquidRateAtStartGroupBox.Left = cutDeclineFrame.Left + WcStartOptionBox.Left
        LiquidRateAtEndGroupBox.Left = LiquidRateAtStartGroupBox.Left

        ' Each chart form is given the same segment so that all the charts show the well being
        ' edited.
        m_RateChartForm.SetModelEntity(GUIWellSegment)
        m_PZChartForm.SetModelEntity(GUIWellSegment)
        m_OilRateCumChartForm.SetModelEntity(GUIWellSegment)
        m_WcCumChartForm.SetModelEntity(GUIWellSegment)
        m_FGLRChartForm.SetModelEntity(GUIWellSegment)

    End Sub
    ''' <summary>
    ''' Every list is cleared before it is filled, so a repeat call when the well changes leaves no
    ''' duplicates from an earlier model.
    ''' </summary>
    Private Sub SetUpComboBoxes()
        Dim owningModel = MyModelEntity.ParentModel
        Utilities.FillProjectComboBox(ProjectsComboBox, ProjectLabel, owningModel)
        Utilities.FillProjectGroupComboBox(ProjectGroupOverridingComboBox, ProjectGroupLabel, owningModel)
        ProjectGroupInfoLabel.Visible = owningModel.ShowProjectGroupOverridingControlsToUser

        currencyComboBox.Items.Clear()
        For Each crc In MyModelEntity.ParentModel.Currencies
            currencyComboBox.Items.Add(crc)
        Next

        CashFlowComboBox.Items.Clear()
        For Each cf In MyModelEntity.ParentModel.CashFlows
            CashFlowComboBox.Items.Add(cf)
        Next

        ActivityGroupComboBox.Items.Clear()
        ' The empty first entry gives the user a way to choose no activity group.
        ActivityGroupComboBox.Items.Add("")
        For Each ag In MyModelEntity.ParentModel.ActivityGroups
            ActivityGroupComboBox.Items.Add(ag.Name)
        Next

        ActivityGroupLinkComboBox.Items.Clear()
        ActivityGroupLinkComboBox.Items.Add("Link to Group Start")
        ActivityGroupLinkComboBox.Items.Add("Link to Group End")

        With IncrementToSingleWellComboBox.Items
            .Clear()
            .Add("") 'allow a blank choice too
            ' "PointingToIncrement" wells are excluded.  They target the increment, not other wells,
            ' and they can't be "increments to single wells".
            For Each r In MyModelEntity.ParentModel.Reservoirs
                For Each s In r.WellSegments
                    ' Candidate wells come from every reservoir of the parent model. The well
                    ' being edited and wells whose ProfileType is Increment are left out.
                    If Not s Is MyModelEntity AndAlso s.ProfileType <> Well.ProfileTypes.Increment Then .Add(s.Name)
                Next
            Next
        End With
    End Sub
#End Region

#Region "Getting Data from the Form"

    ''' <summary>
    ''' Sets the oil rate model's equation to match whichever rate button was checked, then refits
    ''' the decline through WriteOilRateURandPredictionStartToDeclineModel.
    ''' </summary>
    Private Sub optionCurveTypeRate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionExponentialRate.CheckedChanged, optionHarmonicRate.CheckedChanged, optionCcurveRate.CheckedChanged, optionHyperbolicRate.CheckedChanged
        Try
            ' Controls that are set in code while the form loads or reads the entity must not
            ' write back into the model.
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' CheckedChanged fires for the button being cleared as well as the one being set.
            ' Acting only on the checked one applies a switch once.
            If Not CType(eventSender, System.Windows.Forms.RadioButton).Checked Then Exit Sub
            If m_ReadingFormDataFromEntity Then Exit Sub
            Dim oilWaterModel = DataWellSegment.ProductionModel.OilWaterDeclineModel
            If eventSender Is optionHyperbolicRate Then oilWaterModel.RateModel.Equation = DeclineModel.DeclineEquation.ftHyperbolic
            If eventSender Is optionCcurveRate Then oilWaterModel.RateModel.Equation = DeclineModel.DeclineEquation.ftCcurve
            If eventSender Is optionExponentialRate Then oilWaterModel.RateModel.Equation = DeclineModel.DeclineEquation.ftExponential
            If eventSender Is optionHarmonicRate Then oilWaterModel.RateModel.Equation = DeclineModel.DeclineEquation.ftHarmonic
            WriteOilRateURandPredictionStartToDeclineModel()
            oilWaterModel = Nothing
            ' Raised after the model changes so that listeners refresh from the new fit.
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ' On failure the error is reported and completion events are still raised, through the
            ' exception-handling variant.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the rate handler, but it changes the cut model and refits with
    ''' WriteCutURandPredictionStartToDeclineModel.
    ''' </summary>
    Private Sub optionCurveTypeCut_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionExponentialCut.CheckedChanged, optionHarmonicCut.CheckedChanged, optionCcurveCut.CheckedChanged, optionHyperbolicCut.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(eventSender, System.Windows.Forms.RadioButton).Checked Then Exit Sub
            If m_ReadingFormDataFromEntity Then Exit Sub
            Dim CutModel = DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
            If eventSender Is optionHyperbolicCut Then CutModel.Equation = DeclineModel.DeclineEquation.ftHyperbolic
            If eventSender Is optionCcurveCut Then CutModel.Equation = DeclineModel.DeclineEquation.ftCcurve
            If eventSender Is optionExponentialCut Then CutModel.Equation = DeclineModel.DeclineEquation.ftExponential
            If eventSender Is optionHarmonicCut Then CutModel.Equation = DeclineModel.DeclineEquation.ftHarmonic
            CutModel = Nothing
            WriteCutURandPredictionStartToDeclineModel()
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' The option is chosen by testing all three buttons rather than the sender. The guard on
    ''' Checked still makes it run once per switch.
    ''' </summary>
    Private Sub optionFGLR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionFGLR.CheckedChanged, optionGasDecline.CheckedChanged, optionGorTrend.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, System.Windows.Forms.RadioButton).Checked Then Exit Sub
            With DataWellSegment
                If optionFGLR.Checked Then .ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.FglrTrend
                If optionGasDecline.Checked Then .ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.DeclineModel
                If optionGorTrend.Checked Then .ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.GorTrend
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' On Error Resume Next means any failure while refilling the combo box is ignored. The parent
    ''' node text is saved and put back because SetUpParentNodeComboBox repopulates the list.
    ''' </summary>
    Private Sub otherNetworkCheck_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles otherNetworkCheck.CheckStateChanged
        On Error Resume Next
        If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
        Dim str1 As String = wf1_par.Text
        SetUpParentNodeComboBox()
        wf1_par.Text = str1
    End Sub

    ''' <summary>
    ''' Here the Checked test comes before the initialisation guard and sits outside the Try. A
    ''' cleared button does nothing.
    ''' </summary>
    Private Sub optionGasHyperbolicRate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionGasHyperbolicRate.CheckedChanged
        If CType(eventSender, System.Windows.Forms.RadioButton).Checked Then
            Try
                If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
                If m_ReadingFormDataFromEntity Then Exit Sub
                DataWellSegment.ProductionModel.GasDeclineModel.Equation = DeclineModel.DeclineEquation.ftHyperbolic
                WriteGasRateURandPredictionStartToDeclineModel()
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            Catch ex As Exception
                Utilities.ErrorsFromGUI(True, ex, "", Nothing)
                MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
            End Try
        End If
    End Sub
    Private Sub optionGasHarmonicRate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionGasHarmonicRate.CheckedChanged
        If Not (m_Initialising Or m_ReadingFormDataFromEntity) Then
            If CType(eventSender, System.Windows.Forms.RadioButton).Checked Then
                Try
                    If m_ReadingFormDataFromEntity Then Exit Sub
                    DataWellSegment.ProductionModel.GasDeclineModel.Equation = DeclineModel.DeclineEquation.ftHarmonic
                    WriteGasRateURandPredictionStartToDeclineModel()
                    MyModelEntity.RaiseUserActionCompletionEvents(Me)
                Catch ex As Exception
                    Utilities.ErrorsFromGUI(True, ex, "", Nothing)
                    MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
                End Try
            End If
        End If
    End Sub

    Private Sub optionGasExponentialRate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionGasExponentialRate.CheckedChanged
        If Not (m_Initialising Or m_ReadingFormDataFromEntity) Then
            If (CType(eventSender, System.Windows.Forms.RadioButton).Checked = True) Then
                Try
                    If m_ReadingFormDataFromEntity Then Exit Sub
                    DataWellSegment.ProductionModel.GasDeclineModel.Equation = DeclineModel.DeclineEquation.ftExponential
                    WriteGasRateURandPredictionStartToDeclineModel()
                    MyModelEntity.RaiseUserActionCompletionEvents(Me)
                Catch ex As Exception
                    Utilities.ErrorsFromGUI(True, ex, "", Nothing)
                    MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other gas-equation handlers, only m_ReadingFormDataFromEntity is tested here. If
    ''' this button becomes checked while m_Initialising is set, the equation is still written.
    ''' </summary>
    Private Sub optionGasCcurveRate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionGasCcurveRate.CheckedChanged
        If CType(eventSender, System.Windows.Forms.RadioButton).Checked Then
            Try
                If m_ReadingFormDataFromEntity Then Exit Sub
                DataWellSegment.ProductionModel.GasDeclineModel.Equation = DeclineModel.DeclineEquation.ftCcurve
                WriteGasRateURandPredictionStartToDeclineModel()
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            Catch ex As Exception
                Utilities.ErrorsFromGUI(True, ex, "", Nothing)
                MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each choice is stored under the MaintainTechUR key of the oil-water model's Parameter. The
    ''' value records where the GOR at start is taken from: user input, last historical point, or
    ''' last well test.
    ''' </summary>
    Private Sub GorStartOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gorAtStartUserSpecifiedOption.CheckedChanged, gorAtStartLastWellTestOption.CheckedChanged, gorAtStartLastHistoricalOption.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If Not CType(sender, System.Windows.Forms.RadioButton).Checked Then Exit Sub
            With DataWellSegment.ProductionModel.OilWaterDeclineModel
                If gorAtStartUserSpecifiedOption.Checked Then .Parameter(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified
                If gorAtStartLastHistoricalOption.Checked Then .Parameter(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical
                If gorAtStartLastWellTestOption.Checked Then .Parameter(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub


    ''' <summary>
    ''' Only Checked and Unchecked change the flag. Indeterminate leaves it as it was but still
    ''' raises the completion events.
    ''' </summary>
    Private Sub readCumsFromHistCheck_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles readCumsFromHistCheck.CheckStateChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            If m_ReadingFormDataFromEntity Then Exit Sub
            If readCumsFromHistCheck.CheckState = CheckState.Unchecked Then
                Me.GUIWellSegment.ReadCumsAtPredStartFromHistFlag = False
            ElseIf readCumsFromHistCheck.CheckState = CheckState.Checked Then
                Me.GUIWellSegment.ReadCumsAtPredStartFromHistFlag = True
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Offers once per form to switch the well to a decline model when its type is neither Decline
    ''' nor GasOnly. The flag is set before asking, so answering No is not followed by another
    ''' prompt.
    ''' </summary>
    Private Sub PromptIfNecessaryForSwitchToDeclineModel()
        If Not (DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline _
            Or DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly) Then
            If Not needToSetDeclineModelWarningGiven Then
                needToSetDeclineModelWarningGiven = True
                If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("Do you want to set this well to use a decline production model?" & vbCr _
                      & "(Note - the setting can be changed back in 'Type of production model', under the tab 'Basic Well Data' in this dialog box.)", vbYesNo + vbCritical Or vbQuestion, "Evvezo FUTURES") Then
                    DataWellSegment.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline
                    MyModelEntity.RaiseUserActionCompletionEvents(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validating fires when focus leaves the cut UR/decline box or the water-cut start box. The
    ''' cut model is then refitted from the current text.
    ''' </summary>
    Private Sub urCutTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles urOrDeclineCutTextBox.Validating, WcAtStartTextBox.Validating
        'This procedure is triggered whenever the parameters of the control change
        'and will update the data variables in the module for later write out
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            WriteCutURandPredictionStartToDeclineModel()
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the oil rate at decline start and either a nominal decline rate or a UR from the form,
    ''' then refits the rate model. The rate is divided by
    ''' FactorToConvertFromOperatingDayRateToChartRate to turn chart rates back into operating-day
    ''' rates.
    ''' </summary>
    Private Sub WriteOilRateURandPredictionStartToDeclineModel()
        Dim UR As Double, D As Double, date1 As Double

        Dim LiquidRateCutoff As Double '1. Get the current value for the liquid rate cut off options.
        Dim oilWaterModel As DeclineModel_OilWater = DataWellSegment.ProductionModel.OilWaterDeclineModel
        '1. Get the current value of initial Gor and Wc which, if there is a decline
        'for the gas rate, will be maintained when we reset the URs and decline rates
        Dim savedTrendStrings As MaintainingLiquidAndGorTrendStrings
        ' In liquid-trend mode the GOR and water-cut trend strings are captured before the refit
        ' and restored afterwards, so that resetting the decline does not change them.
        If oilWaterModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend Then
            savedTrendStrings = New MaintainingLiquidAndGorTrendStrings(Me)
        End If

        With oilWaterModel.RateModel
            LiquidRateCutoff = .CutOff
            '1. Convert from the current units for the textbox.
            'to the cm3/d used internally by the program
            D = ConvertFromGuiStringToFieldUnits(OilRateAtDeclineStartTextBox.Text, PhysicalQuantityList.ftOil, 1.0#, 1.0#) _
              / DataWellSegment.ProductionModel.FactorToConvertFromOperatingDayRateToChartRate
            'Check that the liquid rate at prediction start
            'is greater than the liquid rate at cutoff. i.e. there is a decline.
            If D > LiquidRateCutoff Then
                D = D
            Else
                ' The start rate must be above the cut-off to give a decline. For example, an
                ' entered 40 against a cut-off of 50 becomes 51.
                D = LiquidRateCutoff + 1.0#
            End If
            'Ensure that the liquid rate at decline start
            'is strictly greater than zero
            If D <= 0 Then D = 1.0#

        End With

        If GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR Then
            ' The yearly nominal rate is turned into a daily one. CDbl throws on non-numeric text,
            ' and the event handlers that call this catch and report that error.
            Dim nomDecRateAtPStart As Double = CDbl(urOrDeclineRateTextBox.Text) / 365.25
            Dim undiscountedUR As Double

            With oilWaterModel.RateModel
                ' Despite its name, date1 holds a cumulative volume: either the cumulative at
                ' plateau end or the well's cumulative oil at prediction start.
                If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                    date1 = .CumHydrocarbonAtPlateauEnd
                Else
                    date1 = GUIWellSegment.CumOilAtPredStart
                End If
                ' When prediction start is not user specified, the rate typed in is replaced by
                ' the model's dQ/dX at the point that the prediction-start option honours, and the
                ' cumulative is taken at that point too.
                If .PredictionStartOption = ParameterSpecification.UserSpecified Then
                    undiscountedUR = date1
                Else
                    D = .dQ_dXatPointThatPredictionStartHonours()
                    undiscountedUR = .CumHydrocarbonAtPointThatPredictionStartHonours()
                End If
                ' Refits the rate model from the daily decline rate at cumulative date1, together
                ' with the rate and UR worked out above.
                .SetParametersFrom_D_and_dQ_dX(nomDecRateAtPStart, date1, D, undiscountedUR)
            End With

        Else
            'We are dealing with UR rather than nominal Decline rate, so
            'Read/check the ultimate recovery.
            'At the moment we assume that the user is entering the UR in the GUI form
            'units of (e6 m3)
            'Convert from the GUI form units to the units used internally by the program
            'which is (m3, fractional). Note the change from % to fractional!
            UR = ConvertFromGuiStringToFieldUnits(CStr(Utilities.ftCDbl(urOrDeclineRateTextBox.Text) * 1000000.0#), PhysicalQuantityList.ftOilCumulative, 1.0#, 1.0#)
            ' UR must exceed the cumulative already produced. Otherwise the user is warned and UR
            ' is set 1% above plus 1, so a cumulative of 1,000,000 gives 1,010,001.
            If UR <= GUIWellSegment.CumOilAtPredStart Then
                EvvezoTaskDialog.EvvezoMsgBox("UR cannot be less than the cumulative oil at prediction start (under Basic Well Data tab)", vbExclamation, "Evvezo FUTURES")
                UR = GUIWellSegment.CumOilAtPredStart * 1.01 + 1.0#
            End If

            'Set the options available for defining the decline parameters
            Dim noCutOffs As Boolean
            If NoCutOffsOption_Rate.Checked Then
                noCutOffs = True
            Else
                noCutOffs = False
            End If

            'Read the other parameters for the decline fit
            Dim LiquidRateCurrentCutoff As Double
            With oilWaterModel.RateModel
                ' With no cut-offs the UR is tied to the cut-off used for the technical UR;
                ' otherwise it uses the abandonment cut-off.
                If noCutOffs Then
                    LiquidRateCurrentCutoff = .CutOffForTechnicalUR
                Else
                    LiquidRateCurrentCutoff = .CutOff
                End If
                ' For a user-specified prediction start there are two cases. In plateau mode, D is
                ' stored directly as the plateau dQ/dX along with the UR. Otherwise the curve is
                ' fitted through the prediction-start cumulative at rate D and the UR at the
                ' cut-off.
                If .PredictionStartOption = ParameterSpecification.UserSpecified Then
                    If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                        .Specified_dQ_dX = D
                        .SetURwithCutOff(UR, LiquidRateCurrentCutoff)
                    Else
                        .Set_Plateau_dQ_dXandTechURFromTwoPointsIn_Q_and_dQ_dX(.CumHydrocarbonAtPredictionStart, D, UR, LiquidRateCurrentCutoff)
                    End If
                Else
                    ' In other cases UR is fixed first, and dQ/dX is then derived to honour the
                    ' prediction-start option while keeping either the technical UR or the UR with
                    ' cut-off.
                    .SetURwithCutOff(UR, LiquidRateCurrentCutoff)
                    If noCutOffs Then
                        .Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                    Else
                        .Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainURwithCutOff)
                    End If
                End If
            End With
        End If

        'Reset the gor and Wc decline profile values to what it was at start of decline,
        'if we have a rate decline only with a liquid trend.
        If oilWaterModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend Then
            ' Only in liquid-trend mode was a snapshot taken, so only then is it restored.
            savedTrendStrings.RestoreValues()
        End If
        savedTrendStrings = Nothing
    End Sub

#End Region

End Class
