' Builds the well editing form and turns edits in its decline-parameter boxes and option buttons
' into changes on the well's scenario data. The constructor wires up designer controls, date
' formats, five embedded chart forms, help topics and shared colours, and CreateControlArrays
' sorts controls into lists by page or network mode. Each handler parses its control, writes into
' DataWellSegment.ProductionModel, runs the matching cut, oil-rate or gas-rate
' Write...URandPredictionStartToDeclineModel step, and raises completion events on MyModelEntity.
' Guarded handlers check m_Initialising and m_ReadingFormDataFromEntity so they ignore events
' raised while the form is being built or filled.
Option Strict Off
Option Explicit On
Imports FUTURE_BASE
Imports FUTURE_USERCONTROLS
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Partial Class EditWellForm
    Inherits FUTURE.EditRunEntityForm
    Public Sub New()

        'This call is required by the Windows Form Designer.

        m_Initialising = True
        InitializeComponent()
        ' This runs while m_Initialising is still True, so any guarded handler fired by
        ' InitializeComponent or by the font change returns at once and writes nothing into the
        ' model.
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton, EnlargeButton1, EnlargeButton2, EnlargeButton3, EnlargeButton4, UndockButton1, UndockButton2, UndockButton3, UndockButton4)
        m_Initialising = False

        'the below line must come after initializecompnent
        dgvAdjTable.NeverIncludeHeaderText_Evvezo = True
        ' The base form class keeps its own reference to the remarks box through this field,
        ' because the box itself is created by the derived form's designer code.
        m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox

        fMainForm.SetHelpTopicID(Me, 1057)

        'Add any initialization after the InitializeComponent() call

        CreateControlArrays()

        'Set the date pickers formats
        OnstreamDatePicker.Format = DateTimePickerFormat.Custom
        ' All three date pickers and the grid's date column use FutureApp.StoredDateFormat, so a
        ' date looks the same wherever it is shown or entered on this form.
        OnstreamDatePicker.CustomFormat = FutureApp.StoredDateFormat

        JoinTableDateTimePicker.Format = DateTimePickerFormat.Custom
        JoinTableDateTimePicker.CustomFormat = FutureApp.StoredDateFormat

        JoinHistoryDateTimePicker.Format = DateTimePickerFormat.Custom
        JoinHistoryDateTimePicker.CustomFormat = FutureApp.StoredDateFormat
        DateColumn.DefaultCellStyle.Format = FutureApp.StoredDateFormat

        ' Each chart form gets the container it will sit in when embedded. These assignments come
        ' before the loop below that switches Embedded on. The chart forms already exist here
        ' because field initialisers run before the constructor body.
        m_RateChartForm.HostControlWhenEmbedded = RateChartContainer
        m_WcCumChartForm.HostControlWhenEmbedded = WcCumChartContainer
        m_OilRateCumChartForm.HostControlWhenEmbedded = RateCumChartContainer
        m_PZChartForm.HostControlWhenEmbedded = PZChartContainer
        m_FGLRChartForm.HostControlWhenEmbedded = FGLRChartContainer

        ' chartsCollection holds the five chart forms in a fixed order, rate chart first, so later
        ' code can treat them as a group. mainChart is set to the rate-time chart.
        chartsCollection = New List(Of InteractiveChartForm)({m_RateChartForm, m_WcCumChartForm, m_OilRateCumChartForm, m_PZChartForm, m_FGLRChartForm})
        For Each c In chartsCollection
            c.Embedded = True
        Next
        mainChart = m_RateChartForm

        ' The form and each tab page get their own help topic id, so help can be looked up for the
        ' form and for each of these tabs separately.
        fMainForm.SetHelpTopicID(Me, 1057)
        fMainForm.SetHelpTopicID(BasicSettingsTab, 1052)
        fMainForm.SetHelpTopicID(ConstraintsTab, 1156)
        fMainForm.SetHelpTopicID(TableTabPage, 1056)
        fMainForm.SetHelpTopicID(_SSTab1_OilDeclineTabPage, 1040)
        fMainForm.SetHelpTopicID(_SSTab1_GasTabPage, 1027)
        fMainForm.SetHelpTopicID(ChartsTabPage, 1042)
        fMainForm.SetHelpTopicID(_SSTab1_TabPage5, 1055)

        ' The grid and the remarks box share one context menu.
        dgvAdjTable.ContextMenuStrip = UndockableControlContextMenuStrip
        RemarksTextBox.ContextMenuStrip = UndockableControlContextMenuStrip

        ' These seven controls all get commonPropertiesColor, so they stand out from the rest of
        ' the form in the same way.
        wf1_name.BackColor = commonPropertiesColor
        wf1_res.BackColor = commonPropertiesColor
        wf1_par.BackColor = commonPropertiesColor
        CashFlowComboBox.BackColor = commonPropertiesColor
        currencyComboBox.BackColor = commonPropertiesColor
        ProjectsComboBox.BackColor = commonPropertiesColor
        ProjectGroupOverridingComboBox.BackColor = commonPropertiesColor

    End Sub
    ''' <summary>
    ''' Returns MyModelEntity typed as Well. Handlers raise their completion events through this
    ''' model object, while parameter values are written through DataWellSegment.
    ''' </summary>
    Public ReadOnly Property GUIWellSegment() As Well
        Get
            Return MyModelEntity
        End Get
    End Property

    ''' <summary>
    ''' Returns MyScenarioEntity typed as WellProperties. Every handler below writes into its
    ''' ProductionModel, which holds the oil/water cut and rate models and the gas decline model.
    ''' </summary>
    Public ReadOnly Property DataWellSegment() As WellProperties
        Get
            Return MyScenarioEntity
        End Get
    End Property

    Private WellsForOtherDeclines As New List(Of Well)
    Private m_WellPropertiesForOtherDeclines As New List(Of WellProperties)
    Private m_GlobalControlDisableApplied As Boolean = False

    'Chart forms
    Private m_PZChartForm As New InteractivePZChartForm()
    ''' <summary>
    ''' Each chart form is created once per form instance, as a field initialiser, and is embedded
    ''' by the constructor rather than shown as a separate window.
    ''' </summary>
    Private m_OilRateCumChartForm As New InteractiveOilRateCumChartForm()
    Private m_RateChartForm As New InteractiveRateTimeChartForm()
    Private m_WcCumChartForm As New InteractiveBSWCumChartForm()
    Private m_FGLRChartForm As New InteractiveFGLRChartForm()

    'List that hold reference to controls to disable based on the equation of the decline
    '(Not yet taking into account disabling related to wc model and tgor model)
    Private tableControls As New List(Of Control)
    Private oilWaterDeclineControls As New List(Of Control)
    Private oilWaterOrGasDeclineControls As New List(Of Control)
    Private gasOnlyDeclineControls As New List(Of Control)
    ''' <summary>
    ''' Filled with the UR, cumulative-at-start, plateau-end and start/end value boxes for the cut,
    ''' oil-rate and gas-rate paths.
    ''' </summary>
    Private declineControlsDisabledForAutoFit As New List(Of Control)
    Private cumulativesAtStartControls As New List(Of Control)
    Private tableOrReservoirControls As New List(Of Control)
    Private reservoirModelControls As New List(Of Control)
    Private prodNetworkControls As New List(Of Control)
    Private notGasInjNetworkControls As New List(Of Control)
    Private notWaterInjNetworkControls As New List(Of Control)
    ''' <summary>
    ''' Typed as RadioButton rather than Control, so code using the list can read Checked without a
    ''' cast.
    ''' </summary>
    Private radioButtonsForUserSpecifiedOrAuto As New List(Of RadioButton)

    'List for printing
    ''' <summary>
    ''' Must run after InitializeComponent, because it adds the designer-created controls. The lists
    ''' are only ever appended to, so calling this a second time would duplicate every entry.
    ''' </summary>
    Private Sub CreateControlArrays()


        ' The table page's labels, browse and name controls, the type and lookup group boxes, and
        ' the adjustable table grid.
        With tableControls
            .Add(Label15)
            .Add(Label17)
            .Add(tableRunNameBox)
            .Add(tableBrowse)
            .Add(tableEntityNameCombo)
            .Add(tableJoinFrame)
            .Add(Label21)
            .Add(viewChartButton)
            .Add(TableTypeGroupBox)
            .Add(dgvAdjTable)
            .Add(TableLookupGroupBox1)
        End With


        'Oil/water decline page
        With oilWaterDeclineControls
            .Add(LiquidCalculationTypeFrame)
            .Add(cutDeclineFrame)
            .Add(rateDeclineFrame)
            .Add(LiquidRateAtStartGroupBox)
            .Add(LiquidRateAtEndGroupBox)
            .Add(declineFGLRframe)
            .Add(gorTrendFrame)
            .Add(FGLRparametersFrame)
            ' The oil/water page has its own initial-options group box. The gas page's
            ' InitialOptionsGroupBox_Gas is listed separately, in oilWaterOrGasDeclineControls.
            .Add(InitialOptionsGroupBox)
        End With

        ' CGR/WGR start and end boxes belong only to the gas decline page.
        With gasOnlyDeclineControls
            .Add(CgrWgrAtStartGroupBox)
            .Add(CgrWgrAtEndGroupBox)
        End With

        ' Controls that stay relevant whether the well uses an oil/water decline or a gas decline.
        With oilWaterOrGasDeclineControls
            .Add(GasRateDeclineFrame)
            .Add(DeclineRateOrUrGroupBox)
            .Add(InitialOptionsGroupBox_Gas)
        End With

        'Controls to disable when Decline Start solution is selected for
        'Auto-Fit (these are set with the select model form, not here)
        With declineControlsDisabledForAutoFit
            ' Each block of three follows the order cut, oil rate, gas rate. The first block holds
            ' the UR or decline boxes, the next the cumulatives at plateau start, and the third
            ' the plateau ends.
            .Add(urOrDeclineCutTextBox)
            .Add(urOrDeclineRateTextBox)
            .Add(urOrDeclineGasRateTextBox)

            .Add(cumOilAtCutStartTextBox)
            .Add(cumOilAtRateStartTextBox)
            .Add(cumGasAtRateStartTextBox)

            .Add(plateauEnd_CutTextBox)
            .Add(plateauEnd_RateTextBox)
            .Add(plateauEnd_GasRateTextBox)

            ' Start and end values for water cut, oil rate, gas rate, liquid rate, GOR, CGR and
            ' WGR.
            .Add(WcAtStartTextBox)
            .Add(OilRateAtDeclineStartTextBox)
            .Add(GasRateAtDeclineStartTextBox)
            .Add(LiquidRateAtStartTextBox)
            .Add(LiquidRateAtEndTextBox)
            .Add(gorAtStartTextBox)
            .Add(gorAtEndTextBox)
            .Add(CgrAtStartTextBox)
            .Add(CgrAtEndTextBox)
            .Add(WgrAtStartTextBox)
            .Add(WgrAtEndTextBox)
        End With

        'reservoirModelControls groups related stuff
        With reservoirModelControls
            ' The reservoir weight box and its two labels.
            .Add(wf1_weight)
            .Add(Label7)
            .Add(Label38)
        End With

        With tableOrReservoirControls


        End With

        'Controls to disable when the start is based on a user-defined cumulative 
        With cumulativesAtStartControls
            ' Cumulative oil, gas and water at start, one box per phase.
            .Add(oilCumAtStartTextBox)
            .Add(gasCumAtStartTextBox)
            .Add(waterCumAtStartTextBox)
        End With

        'Production network page groups
        With prodNetworkControls
            ' The existing notes below mark which entries are hidden rather than disabled. Code
            ' using this list must not assume that every entry is disabled by the same rule.
            .Add(wf2_opt_res)
            .Add(wf2_opt_gas)
            .Add(wf2_opt_decline)
            .Add(OilDensityGroupBox)
            .Add(_wf1_maxrates_1)
            .Add(_wf1_maxrates_3)
            .Add(_wf1_maxrates_5)
            .Add(_wf1_maxrates_6)
            .Add(GasLiftTargetTGLRbox)
            .Add(wf1_watercut)
            .Add(wf1_gor)
            .Add(maxOilRateLabel) 'not actually disabled, but set to invisible when producing gas is not constrained
            .Add(TGLRrequirementGroupBox) 'not actually disabled, but set to invisible when in not in Gaslift
            .Add(maxLiquidRateLabel) 'not actually disabled, but set to invisible when in not in ESP or Gaslift
            .Add(maxLiftGasLabel)
            .Add(GasLiftTargetTGLRLabel)
            .Add(AbandonmentCutLabel) 'not actually disabled, but set to invisible when plateauing gas rate
            .Add(AbandonmentGORLabel) 'not actually disabled
            .Add(wf1_units1)
            .Add(wf1_units3)
            .Add(wf1_units5)
            .Add(wf1_units6)
            .Add(GasLiftTargetTGLRUnitsLabel)
            .Add(units6)
            .Add(units7)
            .Add(ReservesMultiplierLabel) 'visible only when wf1_optres = true
            .Add(reservesMultiplierTextBox) 'visible only when wf1_optres = true
        End With

        ' Max-rate box 2, with its label and units, is kept apart from prodNetworkControls so it
        ' can be switched on its own.
        With notGasInjNetworkControls
            .Add(_wf1_maxrates_2)
            .Add(maxWaterRateLabel)
            .Add(wf1_units2)
        End With

        ' Max-rate box 4, with its label and units, is likewise kept in its own list.
        With notWaterInjNetworkControls
            .Add(_wf1_maxrates_4)
            .Add(maxTotalGasLabel)
            .Add(wf1_units4)
        End With


        ' Six user-specified buttons, one for each start quantity: water cut, oil rate, gas rate,
        ' liquid rate, CGR/WGR and GOR.
        With radioButtonsForUserSpecifiedOrAuto


            .Add(WcStartUserSpecified)
            .Add(OilRateStartUserSpecified)
            .Add(GasRateStartUserSpecified)
            .Add(LiquidRateAtStartUserSpecifiedRadioButton)
            .Add(CgrWgrStartUserSpecifiedRadioButton)
            .Add(GorAtStartUserSpecifiedOption)
        End With
    End Sub

    ''' <summary>
    ''' On Validating, stores the cut model's ac from the box and then refreshes the cut UR and
    ''' prediction start. Non-numeric text leaves ac unchanged and raises no completion event.
    ''' </summary>
    Private Sub a_cutTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles a_cutTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            ' With Option Strict Off, IsNumeric's False compares equal to 0. Any text that is not
            ' a number, including blank, therefore ends the handler here.
            If IsNumeric(a_cutTextBox.Text) = 0 Then Exit Sub

            DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel.ac = (ftCDbl(a_cutTextBox.Text))

            ' Runs after ac is stored, so the cut UR and prediction-start step works from the new
            ' value.
            WriteCutURandPredictionStartToDeclineModel()

            ' Completion events are raised only after the model and the derived cut values are
            ' both up to date.
            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ' On failure the error is reported, and the exception-handling variant still raises
            ' completion events so listeners are not left waiting.
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Which coefficient the b box feeds depends on the cut model's equation. For "0.5", an
    ''' exponential equation stores bc = 0.5 and any other equation stores bh = 0.5. Blank or other
    ''' non-numeric text sets UseDefaultBc instead, whatever the equation is.
    ''' </summary>
    Private Sub b_cutTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles b_cutTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            With DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
                If IsNumeric(b_cutTextBox.Text) Then
                    If .Equation = DeclineModel_Exponential.Equations.ExponentialDeclineEquation Then
                        .bc = (ftCDbl(b_cutTextBox.Text))
                    Else
                        .bh = (ftCDbl(b_cutTextBox.Text))
                    End If
                Else
                    .UseDefaultBc = True
                End If
            End With

            WriteCutURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the cut ac box, applied to the oil rate model. The follow-up step is the
    ''' oil-rate UR and prediction start instead of the cut one.
    ''' </summary>
    Private Sub a_rateTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles a_rateTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            If IsNumeric(a_rateTextBox.Text) = 0 Then Exit Sub
            DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.ac = (ftCDbl(a_rateTextBox.Text))

            WriteOilRateURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Stores ac on the gas decline model when the text is numeric. This handler has no
    ''' initialising or reading-from-entity check, so it also acts on events raised while those
    ''' flags are set.
    ''' </summary>
    Private Sub a_gasrateTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles a_GasRateTextBox.Validating
        Try
            If IsNumeric(a_GasRateTextBox.Text) = 0 Then Exit Sub
            DataWellSegment.ProductionModel.GasDeclineModel.ac = (ftCDbl(a_GasRateTextBox.Text))

            WriteGasRateURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Oil-rate counterpart of the cut b box. An exponential equation gets bc, any other equation
    ''' gets bh, and non-numeric text sets UseDefaultBc. There is no initialising or reading check
    ''' here.
    ''' </summary>
    Private Sub b_rateTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles b_rateTextBox.Validating
        Try
            If IsNumeric(b_rateTextBox.Text) Then
                If DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.Equation = DeclineModel_Exponential.Equations.ExponentialDeclineEquation Then
                    DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.bc = (ftCDbl(b_rateTextBox.Text))
                Else
                    DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.bh = (ftCDbl(b_rateTextBox.Text))
                End If

            Else
                DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.UseDefaultBc = True
            End If

            WriteOilRateURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Gas counterpart of the b-box handlers. The value goes to bc or bh by equation, or
    ''' UseDefaultBc is set when the text is not numeric.
    ''' </summary>
    Private Sub b_GasrateTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles b_GasRateTextBox.Validating
        Try
            If IsNumeric(b_GasRateTextBox.Text) Then
                If DataWellSegment.ProductionModel.GasDeclineModel.Equation = DeclineModel_Exponential.Equations.ExponentialDeclineEquation Then
                    DataWellSegment.ProductionModel.GasDeclineModel.bc = (ftCDbl(b_GasRateTextBox.Text))
                Else
                    DataWellSegment.ProductionModel.GasDeclineModel.bh = (ftCDbl(b_GasRateTextBox.Text))
                End If
            Else
                DataWellSegment.ProductionModel.GasDeclineModel.UseDefaultBc = True
            End If

            WriteGasRateURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by two boxes and branched on the sender. Text in the plateau-start cumulative box
    ''' turns UsePlateau on and stores the value; clearing the box turns UsePlateau off and leaves
    ''' the stored start cumulative as it was. For example, "2.5" becomes 2500000, which is passed
    ''' as a string to the converter with the CumulativeVolumeGas quantity and the arguments 1000
    ''' and 1.
    ''' </summary>
    Private Sub cumGasAtRateStartTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cumGasAtRateStartTextBox.Validating, plateauEnd_GasRateTextBox.Validating
        Try
            If eventSender Is cumGasAtRateStartTextBox Then
                If cumGasAtRateStartTextBox.Text <> "" Then
                    DataWellSegment.ProductionModel.GasDeclineModel.UsePlateau = True
                    DataWellSegment.ProductionModel.GasDeclineModel.CumHydrocarbonAtPlateauStart = ConvertFromGuiStringToFieldUnits(CStr(ftCDbl(cumGasAtRateStartTextBox.Text) * 1000000), PhysicalQuantityList.CumulativeVolumeGas, 1000, 1)
                Else
                    DataWellSegment.ProductionModel.GasDeclineModel.UsePlateau = False
                End If
            Else
                ' The plateau-end box is always parsed and stored, whatever UsePlateau is set to.
                ' A parse failure ends up in the Catch below.
                DataWellSegment.ProductionModel.GasDeclineModel.CumHydrocarbonAtPlateauEnd = ConvertFromGuiStringToFieldUnits(CStr(ftCDbl(plateauEnd_GasRateTextBox.Text) * 1000000), PhysicalQuantityList.CumulativeVolumeGas, 1000, 1)
            End If

            WriteGasRateURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' These two boxes store nothing themselves. The matching
    ''' Write...URandPredictionStartToDeclineModel step is the only thing run before the completion
    ''' events.
    ''' </summary>
    Private Sub OilRateAtDeclineStartTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles OilRateAtDeclineStartTextBox.Validating, GasRateAtDeclineStartTextBox.Validating
        Try

            If eventSender Is OilRateAtDeclineStartTextBox Then
                WriteOilRateURandPredictionStartToDeclineModel()
            Else
                WriteGasRateURandPredictionStartToDeclineModel()
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Oil-rate counterpart of the gas plateau handler, with the same ×1000000 scaling. It passes
    ''' the CumulativeVolumeOil quantity and the arguments 1 and 1, so "3" reaches the converter as
    ''' "3000000".
    ''' </summary>
    Private Sub cumOilAtRateStartTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles plateauEnd_RateTextBox.Validating, cumOilAtRateStartTextBox.Validating
        Try

            If eventSender Is cumOilAtRateStartTextBox Then
                If cumOilAtRateStartTextBox.Text <> "" Then
                    DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.UsePlateau = True
                    DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.CumHydrocarbonAtPlateauStart = ConvertFromGuiStringToFieldUnits(CStr(ftCDbl(cumOilAtRateStartTextBox.Text) * 1000000), PhysicalQuantityList.CumulativeVolumeOil, 1, 1)
                Else
                    DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.UsePlateau = False
                End If
            Else
                DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel.CumHydrocarbonAtPlateauEnd = ConvertFromGuiStringToFieldUnits(CStr(ftCDbl(plateauEnd_RateTextBox.Text) * 1000000), PhysicalQuantityList.CumulativeVolumeOil, 1, 1)
            End If

            WriteOilRateURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Cut-model counterpart of the oil-rate plateau handler, with the same scaling and converter
    ''' arguments. Unlike that handler, it is skipped while the form is initialising or reading from
    ''' the entity.
    ''' </summary>
    Private Sub cumOilAtCutStartTextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cumOilAtCutStartTextBox.Validating, plateauEnd_CutTextBox.Validating
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            With DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
                If eventSender Is cumOilAtCutStartTextBox Then
                    If cumOilAtCutStartTextBox.Text <> "" Then
                        .UsePlateau = True
                        .CumHydrocarbonAtPlateauStart = ConvertFromGuiStringToFieldUnits(CStr(ftCDbl(cumOilAtCutStartTextBox.Text) * 1000000), PhysicalQuantityList.CumulativeVolumeOil, 1, 1)
                    Else
                        .UsePlateau = False
                    End If
                Else
                    .CumHydrocarbonAtPlateauEnd = ConvertFromGuiStringToFieldUnits(CStr(ftCDbl(plateauEnd_CutTextBox.Text) * 1000000), PhysicalQuantityList.CumulativeVolumeOil, 1, 1)
                End If
            End With

            WriteCutURandPredictionStartToDeclineModel()

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the selection raises CheckedChanged on both buttons. The button being unchecked
    ''' exits early, so SetIsAdjustable runs once per change: (True, True) for adjustable, and
    ''' (False, False) for the other choice.
    ''' </summary>
    Private Sub SpectreTableRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AdjustableTableRadioButton.CheckedChanged, SpectreTableRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' Under Option Strict Off the Object sender is converted to RadioButton implicitly.
            Dim senderButton As RadioButton = sender

            If senderButton.Checked = False Then Exit Sub

            If senderButton Is AdjustableTableRadioButton Then
                DataWellSegment.ProductionModel.SetIsAdjustable(True, True)
            Else 'spectre
                DataWellSegment.ProductionModel.SetIsAdjustable(False, False)
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Six cut-off buttons, one pair each for rate, cut and gas rate, share this handler. Only the
    ''' button becoming checked refreshes the form from the decline model. Nothing is written to the
    ''' model and no completion event is raised.
    ''' </summary>
    Private Sub CutOffOptions_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CutOffOption_Rate.CheckedChanged, NoCutOffsOption_Rate.CheckedChanged, NoCutOffsOption_Cut.CheckedChanged, CutOffOption_Cut.CheckedChanged, NoCutOffsOption_GasRate.CheckedChanged, CutOffOption_GasRate.CheckedChanged
        Try

            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            If CType(eventSender, RadioButton).Checked Then
                FillBoxesEtcFromFormDeclineModel()
            End If

        Catch ex As Exception
            ' Errors here are only reported, because no model change was started that listeners
            ' would need to hear about.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the cut-off button that governs the liquid and GOR trends. RateDeclineWithLiquidTrend
    ''' maps to the rate button, and every other liquid calculation type, cut trend or independent
    ''' declines, maps to the cut button.
    ''' </summary>
    Private Function CutOffOption_RelevantForLiquidAndGorTrends() As RadioButton
        If DataWellSegment.ProductionModel.OilWaterDeclineModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend Then
            CutOffOption_RelevantForLiquidAndGorTrends = CutOffOption_Rate
        Else
            CutOffOption_RelevantForLiquidAndGorTrends = CutOffOption_Cut
        End If
    End Function

    ''' <summary>
    ''' Maps the three liquid calculation buttons to the three LiquidCalculationTypes values. The
    ''' two-decline-curves button falls through to the Else branch and gives
    ''' IndependentCutAndRateDeclines.
    ''' </summary>
    Private Sub LiquidCalculationRadioButtons_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles twoDeclineCurvesRadioButton.CheckedChanged, cutDeclineWithLiquidTrendRadioButton.CheckedChanged, rateDeclineWithLiquidTrendRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' Only the button becoming checked acts, so the type is set once per change rather
            ' than once for each button that changed state.
            If Not (CType(eventSender, RadioButton).Checked) Then Exit Sub

            If eventSender Is cutDeclineWithLiquidTrendRadioButton Then
                DataWellSegment.ProductionModel.OilWaterDeclineModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.CutDeclineWithLiquidTrend
            ElseIf eventSender Is rateDeclineWithLiquidTrendRadioButton Then
                DataWellSegment.ProductionModel.OilWaterDeclineModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend
            Else
                DataWellSegment.ProductionModel.OilWaterDeclineModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
