' Loads one network node's settings into this editing form and keeps the form's labels and
' drop-down lists in step with the model. The constructor wires up fonts, help topics and the
' name-validation handler. SetModelEntity_EntitySpecificPortion refreshes unit labels and category
' choices and empties both pressure grids when a node is attached.
' ReadFormDataFromEntity_EntitySpecificPortion then copies values from DataNode and GUINode into
' the controls, converting field units to display units, and finishes by re-evaluating which
' controls are enabled. WriteFormDataToEntity here only tidies the node's pressure calculation
' lists.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Partial Friend Class EditNodeForm
	Inherits FUTURE.EditRunEntityForm
	
	Public Sub New()
		
		'Do not fire Click events during initialisation
		m_Initialising = True
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		' The font is applied while m_Initialising is still True, so any events raised while
		' controls are restyled also see the initialising flag.
		ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

		m_Initialising = False
		
		'Point to this form's textbox to avoid linking to property on this page
		m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox
		
		' With any OS font other than Segoe UI, the CO2 and H2S labels get fixed plain-text
		' captions. With Segoe UI the designer captions are kept.
		If Not OSFont.Name.Equals("Segoe UI") Then
			CO2Label.Text = "Maximum CO2 Fraction"
			H2SLabel.Text = "Maximum H2S Fraction"
		End If

		' Routes validation of the name box through the shared EntityName_Validating handler, so
		' the name check runs when focus leaves the box.
		AddHandler pf1_name.Validating, AddressOf EntityName_Validating
		
		' Registers one help topic for the form as a whole and a separate topic for each tab page.
		fMainForm.SetHelpTopicID(Me, 1038)
		fMainForm.SetHelpTopicID(SettingsTab, 1049)
		fMainForm.SetHelpTopicID(ConstraintsTabPage, 1050)
		fMainForm.SetHelpTopicID(SplitTabPage, 1067)
		fMainForm.SetHelpTopicID(ConversionTabPage, 1053)
		fMainForm.SetHelpTopicID(RemarksTab, 1054)
		
        LiquidHeadDGV.IsBuiltInContextMenuEnabled = True
		GasCompressionDGV.IsBuiltInContextMenuEnabled = True
	End Sub
    ''' <summary>
    ''' Collects category names from every categorisation whose AppliesToType is not Node. The
    ''' SortedSet drops duplicates and orders the names, so two categorisations that both contain
    ''' "North" produce a single "North" entry.
    ''' </summary>
    Private Sub SetUpAllocationCategoryComboBox()
        Dim uniqueCategoryNames As New SortedSet(Of String)

        ' Find whether a unique list of categorisations exist
        For Each cat As Categorisation In ParentModel.Categorisations
            If Not cat.AppliesToType = GetType(Node) Then
                For Each categoryItem As Category In cat.Categories
                    uniqueCategoryNames.Add(categoryItem.Name)
                Next
            End If
        Next

        With AllocationCategoryComboBox.Items
            .Clear()
            ' The blank first item matches the empty text that the read method sets when the node
            ' has no CategoryForSalesAllocation.
            .Add("") ' Allow for nothing to be selected
            .AddRange(uniqueCategoryNames.ToArray)
        End With

        ' Widens the drop-down list so the longest category name is not cut off.
        ResizeDropDownWidthToFitItems(AllocationCategoryComboBox)

    End Sub


	''' <summary>
	''' Runs when a node is attached to the form. Labels and category choices are rebuilt first.
	''' Both grids are then emptied so that rows from a previously shown node do not linger; the
	''' read method refills a grid only when the matching table calculation type is selected.
	''' </summary>
	Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
		UpdateFormLabels()
        SetUpAllocationCategoryComboBox()

        ParentNodeComboBox.BackColor = commonPropertiesColor
		
        SetupGridConversion()
		LiquidHeadDGV.Rows.Clear()
        GasCompressionDGV.Rows.Clear()

	End Sub
	
	
	''' <summary>
	''' Sets every unit caption from the current UnitsLabel strings. The UDF captions come from the
	''' parent model instead, so they follow the model's UDF name and units rather than the unit
	''' system.
	''' </summary>
	Private Sub UpdateFormLabels()
		
		'Create temporary references - Purely for convenience to reduce line length
		Dim Unit As UnitsLabel = Me.UnitsLabel
		
		pf1_units1.Text = Unit.LiqRate
		pf1_units2.Text = Unit.LiqRate
		pf1_units3.Text = Unit.LiqRate
		pf1_units4.Text = Unit.GasRate_k
		pf1_units5.Text = Unit.GasRate_k
        LiftGasUsedTextBox.Text = Unit.GasRate_k
		GasLiftTargetTGLRUnitsLabel.Text = Unit.GasToLiqRatio
        pf1_units6.Text = Unit.GasRate_k

        UdfLabel.Text = GUINode.ParentModel.UdfName & " Rate"
        UdfUnitsLabel.Text = GUINode.ParentModel.UdfRateUnitsString

        UdfFractionLabel.Text = GUINode.ParentModel.UdfName & " Fraction"

        TgorConstraintUnitsLabel.Text = Unit.GasToLiqRatio
		PgorConstraintUnitsLabel.Text = Unit.GasToLiqRatio

		injGasUnitLabel.Text = Unit.GasRate_k
        injWaterUnitLabel.Text = Unit.LiqRate

        PowerConstraintUnitsLabel.Text = Unit.PowerRate
		GHGConstraintUnitsLabel.Text = Unit.GhgRate
		

		' The base-load caption adds a qualifier, so it reads as the power rate followed by
		' "(during operating time)".
		powerBaseLoadUnitsLabel.Text = Unit.PowerRate & " (during operating time)"
		powerForOilUnitsLabel.Text = Unit.PowerPerLiquidRate
        powerForWaterUnitsLabel.Text = Unit.PowerPerLiquidRate
        powerForTotalGasUnitsLabel.Text = Unit.PowerPerGasRate
		powerForLiftGasUnitsLabel.Text = Unit.PowerPerGasRate
        powerForInjWaterUnitsLabel.Text = Unit.PowerPerLiquidRate
		powerForInjGasUnitsLabel.Text = Unit.PowerPerGasRate

        AbandonmentOilRateUnitsLabel.Text = Unit.LiqRate
		AbandonmentGasRateUnitsLabel.Text = Unit.GasRate_k
        AbandonmentGorUnitsLabel.Text = Unit.GasToLiqRatio

        PressureResidualUnitsLabel.Text = Unit.Pressure
        ManifoldPressureUnitsLabel.Text = Unit.PressureAbs
		PipeEndPressureUnitsLabel.Text = Unit.PressureAbs
        ReferencePressureLabel.Text = Unit.PressureAbs
		BHPconstantLabel.Text = Unit.PressureAbs
		dBHP_dTHPLabel.Text = Unit.PressureToPressureRatio
		dBHP_dOilRateLabel.Text = Unit.PressurePerLiquidRate
        dBHP_dWaterRateLabel.Text = Unit.PressurePerLiquidRate
		dBHP_dGasRateLabel.Text = Unit.PressurePerGasRate
		
		fuelGasUnitsLabel.Text = Unit.GasRatePerPower
		fuelOilUnitsLabel.Text = Unit.LiquidRatePerPower
        GHGfromGasUnitLabel.Text = Unit.GhgPerGasVol
        GHGfromOilUnitLabel.Text = Unit.GhgPerLiquidVol

        salesOilValueUnitLabel.Text = Unit.perLiqVol
        salesWaterValueUnitLabel.Text = Unit.perLiqVol
        salesGasValueUnitLabel.Text = Unit.perGasVol
        salesUDFValueUnitLabel.Text = GUINode.ParentModel.UdfPerVolUnitsString
        salesPowerCostUnitsLabel.Text = Unit.perPowerProduced
        salesGhgCostUnitsLabel.Text = Unit.perGHG
		
        ' Grid column headers embed the unit in brackets, for example "Liquid Rate (" + LiqRate +
        ' ")".
        Dim lblText As String = "Liquid Rate (" & Unit.LiqRate & ")"
		DirectCast(LiqRateColumn, DataGridViewColumn).HeaderText = lblText

        lblText = "Pressure Head (" & Unit.Pressure & ")"
        DirectCast(PressureHeadColumn, DataGridViewColumn).HeaderText = lblText

        lblText = "Gas Rate (" & Unit.GasRate_k & ")"
        DirectCast(GasRateColumn, DataGridViewColumn).HeaderText = lblText

        ' The compression ratio header shows absolute pressure over absolute pressure, because the
        ' ratio is dimensionless.
        lblText = "Compression Ratio (" & Unit.PressureAbs & "/" & Unit.PressureAbs & ")"
        DirectCast(CompressionRatioColumn, DataGridViewColumn).HeaderText = lblText

        Unit = Nothing

    End Sub
	
	
	''' <summary>
	''' Reads NodeProperties (DataNode) and the Node (GUINode) into the controls. Numeric values go
	''' through ConvertFromFieldToGuiUnitsString with a physical quantity and, for gas rates, a
	''' multiplier. The last step calls UpdateFormEnabledControls, so enabled states reflect the
	''' check boxes and radio buttons set here.
	''' </summary>
	Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
		
		Dim properties As NodeProperties = DataNode
		Dim node As Node = GUINode

        pf1_name.Text = node.Name
		NetworkNameLabel.Text = node.ParentNetwork.Name
		
		' Only the Disabled status clears the active box. Every other status shows the node as
		' active.
		If properties.Status = NodeStates.Disabled Then
			pf1_activecheck.Checked = False
		Else
			pf1_activecheck.Checked = True
		End If
        KeyNodeCheckBox.Checked = node.KeyNode

        ' Sales options
        IsSalesPointCheckBox.Checked = node.IsSalesPoint
        ' Any allocation method other than WellHeadRates selects the flow-from-well-to-node
        ' option.
        If node.SalesAllocationMethod = FUTURE.Node.SalesAllocationMethods.WellHeadRates Then
            SalesAllocationByWellHeadRatesRadioButton.Checked = True
        Else
            SalesAllocationByFlowFromWellToNodeRadioButton.Checked = True
        End If
        If node.CategoryForSalesAllocation Is Nothing Then
            AllocationCategoryComboBox.Text = ""
        Else
            AllocationCategoryComboBox.Text = node.CategoryForSalesAllocation.Name
        End If
        ' Sales values are displayed only for sales points. For other nodes the boxes are blanked
        ' rather than showing stored values.
        If node.IsSalesPoint Then
            With properties
                salesOilValueTextBox.Text = ConvertFromFieldToGuiUnitsString(.OilValue, PhysicalQuantityList.ftInverseLiquid)
                salesWaterValueTextBox.Text = ConvertFromFieldToGuiUnitsString(.WaterValue, PhysicalQuantityList.ftInverseLiquid)
                salesGasValueTextBox.Text = ConvertFromFieldToGuiUnitsString(.GasValue, PhysicalQuantityList.ftInverseGas)
                ' The UDF value uses the model's own inverse-rate quantity, because its units
                ' depend on how the UDF is defined.
                salesUDFValueTextBox.Text = ConvertFromFieldToGuiUnitsString(.UdfValue, .ParentModel.UdfInverseRatePhysicalQuantity)
                salesPowerCostTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerCost)
                salesGhgCostTextBox.Text = ConvertFromFieldToGuiUnitsString(.GhgCost)
            End With
        Else
            salesOilValueTextBox.Text = ""
            salesWaterValueTextBox.Text = ""
            salesGasValueTextBox.Text = ""
            salesUDFValueTextBox.Text = ""
            salesPowerCostTextBox.Text = ""
            salesGhgCostTextBox.Text = ""
        End If

        ' A head node shows a single placeholder parent and a blank step parent. Only other nodes
        ' get the full candidate lists built.
        If node.IsHeadNode Then

            ParentNodeComboBox.Items.Clear()
            ParentNodeComboBox.Items.Add("<HEAD NODE>")
            ParentNodeComboBox.Text = "<HEAD NODE>"

            StepParentComboBox.Items.Clear()
            StepParentComboBox.Items.Add("")
            StepParentComboBox.Text = ""

        Else

			UpdateParentAndStepParentComboBoxes()

		End If

		ReversibleParentFlowCheckBox.Checked = properties.ReversibleParentFlow
		ReversibleStepParentFlowCheckBox.Checked = properties.ReversibleStepParentFlow

		' Builds the link caption with the correct plural. Zero gives "No additional links", 1
		' gives "1 additional link", and 3 gives "3 additional links".
		Dim linkCount As Integer = node.Connectors.Count
		If linkCount = 0 Then
			LinksCountLabel.Text = "No additional links"
		ElseIf linkCount = 1 Then
			LinksCountLabel.Text = "1 additional link"
		Else
			LinksCountLabel.Text = linkCount.ToString & " additional links"
		End If

		' Production networks are labelled as linking to injection. Any other network type is
		' labelled as linking from production.
		If node.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
			LinkDescriptionLabel.Text = "Links to injection:"
		Else
			LinkDescriptionLabel.Text = "Links from production:"
		End If

		' NaN marks an unset coordinate and is displayed as an empty box.
		If Double.IsNaN(node.XCoordinate) Then
			xCoordinateBox.Text = ""
		Else
            xCoordinateBox.Text = CStr(node.XCoordinate)
        End If

        If Double.IsNaN(node.YCoordinate) Then
			yCoordinateBox.Text = ""
		Else
			yCoordinateBox.Text = CStr(node.YCoordinate)
        End If

        ' The local reference is cleared here, so later lines reach the node through GUINode
        ' directly.
        node = Nothing
		
        With properties

            GeneratesPowerCheckBox.Checked = .IsPowerGenerator
            ' Gas-rate quantities pass an extra multiplier of 0.001, as do the gas-rate constraint
            ' and abandonment fields below. Liquid rates pass none.
            fuelGasTextBox.Text = ConvertFromFieldToGuiUnitsString(.FuelGas_Per_kW, PhysicalQuantityList.ftGasRate, 0.001)
            fuelOilTextBox.Text = ConvertFromFieldToGuiUnitsString(.FuelOil_Per_kW, PhysicalQuantityList.ftLiquidRate)
            powerBaseLoadTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedConstant)

            powerForOilTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.Oil, PhysicalQuantityList.ftInverseLiquid)
            PowerForWaterTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.Water, PhysicalQuantityList.ftInverseLiquid)
            powerForTotalGasTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.TotalGas, PhysicalQuantityList.ftInverseGas)
            powerForLiftGasTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.LiftGas, PhysicalQuantityList.ftInverseGas)
            powerForInjWaterTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.InjectionWater, PhysicalQuantityList.ftInverseLiquid)
            powerForInjGasTextBox.Text = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.InjectionGas, PhysicalQuantityList.ftInverseGas)

        End With

        LiftGasSupplyCheckBox.Checked = properties.IsLiftGasSupply
		' Any node that is not a lift gas compressor is shown as taking lift gas from wells.
		If properties.IsLiftGasCompressor Then
			LiftGasCompressorRadioButton.Checked = True
		Else
			LiftGasFromWellsRadioButton.Checked = True
        End If

        GHGSourceCheckBox.Checked = properties.IsGhgSource
        If properties.CalculateGhgFromCompositionFlag Then
            CalculateGHGFromCompositionRadioButton.Checked = True
        Else
            SpecifyGHGValuesRadioButton.Checked = True
        End If
        GHGfromGasTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.CO2_Per_Kscf, PhysicalQuantityList.ftInverseGas)
        GHGfromOilTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.CO2_Per_Stb, PhysicalQuantityList.ftInverseLiquid)

        ' Uptime is shown as the raw factor with no unit conversion.
        pf1_uptime.Text = CStr(properties.UptimeFactor)
		If properties.IsIndependentUptime Then
			IndependentUptimeRadioButton.Checked = True
		Else
			DependentUptimeRadioButton.Checked = True
		End If
		
		' This Select has no Case Else. For any other option value none of the three buttons is
		' set here, and they keep their previous state.
		Select Case properties.TwoParentUptimeOption
		Case NodeProperties.TwoParentUptimeOptions.FromSplit
			UptimeFromSplitRadioButton.Checked = True
		Case NodeProperties.TwoParentUptimeOptions.MinimumOfParentAndStepParent
			UptimeMinimumRadioButton.Checked = True
		Case NodeProperties.TwoParentUptimeOptions.MaximumOfParentAndStepParent
			UptimeMaximumRadioButton.Checked = True
		End Select
		
        ' Well counts are converted to Double and passed with ftOther so they share the same
        ' formatting path as the other values.
        CurrentWellCountLabel.Text = ConvertFromFieldToGuiUnitsString(CDbl(properties.TotalWellCount), PhysicalQuantityList.ftOther)
        MaxWellCountTextBox.Text = ConvertFromFieldToGuiUnitsString(CDbl(properties.MaxWellCount), PhysicalQuantityList.ftOther)

        If properties.TopPipeline Is Nothing Then
            tubingNameTextBox.Text = ""
        Else
            tubingNameTextBox.Text = properties.TopPipeline.DatabaseLongName
        End If

        ControllablePressureDropCheckBox.Checked = properties.TopChoke.ControllablePressureDrop

		PressureResidualTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.MaxPressureResidual, PhysicalQuantityList.ftPressure)
		
		'Get pressure calculation options
		CalculatePressuresCheckBox.Checked = DataNode.IsCalculatingPressures
		Select Case properties.PressureCalcType
		Case NodeProperties.PressureCalcTypes.VfpTable
			PCalcVFPTableOption.Checked = True
			
		Case NodeProperties.PressureCalcTypes.Linear
			PCalcLinearOption.Checked = True
			
		' Table data is loaded into a grid only for the two table-based calculation types.
		Case NodeProperties.PressureCalcTypes.HeadVsLiquidRateTable
			PCalcHeadTableOption.Checked = True
			ReadLiquidHeadTableFromEntity()

        Case NodeProperties.PressureCalcTypes.CompressionRatioVsGasRateTable
            PCalcRatioTableOption.Checked = True
            ReadGasCompressionRatioTableFromEntity()

		Case NodeProperties.PressureCalcTypes.None ' Pressure calculations are turned off
            CalculatePressuresCheckBox.Checked = False
		End Select

        FprDataCheckBox.Checked = GUINode.ReportFlowPressureRelationFlag

        ManifoldPressureTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.ManifoldPressureLimit, PhysicalQuantityList.ftPressure)
		' Only the three listed constraint types select a button. Any other value leaves the
		' previous selection in place.
		Select Case properties.ManifoldPressureConstraintType
			Case Constraint.ConstraintTypes.MoreThanOrEquals
				ManifoldPressureIsMinRadioButton.Checked = True
			Case Constraint.ConstraintTypes.Equality
				ManifoldPressureIsEqualityRadioButton.Checked = True
			Case Constraint.ConstraintTypes.LessThanOrEquals
				ManifoldPressureIsMaxRadioButton.Checked = True
		End Select
		
		PipeEndPressureTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.ThpLimit, PhysicalQuantityList.ftPressure)
		Select Case properties.ThpLimitType
			Case Constraint.ConstraintTypes.MoreThanOrEquals
				PipeEndPressureIsMinRadioButton.Checked = True
			Case Constraint.ConstraintTypes.Equality
				PipeEndPressureIsEqualityRadioButton.Checked = True
			Case Constraint.ConstraintTypes.LessThanOrEquals
				PipeEndPressureIsMaxRadioButton.Checked = True
		End Select

        With properties
            BHPconstantTextBox.Text = ConvertFromFieldToGuiUnitsString(.BhpConstant_Fixed, PhysicalQuantityList.ftPressure)
            dBHP_dTHPTextBox.Text = ConvertFromFieldToGuiUnitsString(.dBhp_dThp_Fixed)
            dBHP_dOilRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.dBhp_dOil_Fixed, PhysicalQuantityList.ftPressurePerLiquidRate)
            dBHP_dWaterRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.dBhp_dWater_Fixed, PhysicalQuantityList.ftPressurePerLiquidRate)
            dBHP_dGasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.dBhp_dGas_Fixed, PhysicalQuantityList.ftPressurePerGasRate)
        End With

		' Pressure-proportional scaling settings are stored on the node's TopChoke.
		ConstraintScalingCheckBox.Checked = properties.TopChoke.IsProportionalToPressure
		
        ReferencePressureTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.TopChoke.ReferencePressure, PhysicalQuantityList.ftPressure)
		
        FractionAtZeroPressureTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.TopChoke.FractionAtZeroPressure)

        ' Constraint
        With properties
            _pf1_maxrates_1.Text = ConvertFromFieldToGuiUnitsString(.OilConstraint, PhysicalQuantityList.ftLiquidRate)
            _pf1_maxrates_2.Text = ConvertFromFieldToGuiUnitsString(.WaterConstraint, PhysicalQuantityList.ftLiquidRate)
            _pf1_maxrates_3.Text = ConvertFromFieldToGuiUnitsString(.LiquidConstraint, PhysicalQuantityList.ftLiquidRate)
            _pf1_maxrates_4.Text = ConvertFromFieldToGuiUnitsString(.TotalGasConstraint, PhysicalQuantityList.ftGasRate, 0.001)
            _pf1_maxrates_5.Text = ConvertFromFieldToGuiUnitsString(.LiftGasConstraint, PhysicalQuantityList.ftGasRate, 0.001)
            LiftGasUsedTextBox.Text = ConvertFromFieldToGuiUnitsString(.LiftGasUsedConstraint, PhysicalQuantityList.ftGasRate, 0.001)

            GasLiftTargetTGLRbox.Text = ConvertFromFieldToGuiUnitsString(.TGLRConstraint, PhysicalQuantityList.ftGOR)
            _pf1_maxrates_6.Text = ConvertFromFieldToGuiUnitsString(.ProdGasConstraint, PhysicalQuantityList.ftGasRate, 0.001)

            UdfConstraintTextBox.Text = ConvertFromFieldToGuiUnitsString(.UdfConstraint, GUINode.ParentModel.UdfRatePhysicalQuantity, GUINode.ParentModel.UdfRateFieldToMetricConversionMultiplier)
        End With

		If properties.IsCalendarDayConstraint = True Then
			CalendarDayConstraintsRadioButton.Checked = True
		Else
			OperatingDayConstraintsRadioButton.Checked = True
		End If
		' Any constraint type other than Equality or LessThanOrEquals is shown as a minimum
		' constraint.
		Select Case properties.TopChoke.ConstraintType
			Case Constraint.ConstraintTypes.Equality
				EqualitiesConstraintsRadioButton.Checked = True
			Case Constraint.ConstraintTypes.LessThanOrEquals
				MaximumConstraintsRadioButton.Checked = True
			Case Else
				MinimumConstraintsRadioButton.Checked = True
		End Select
        ' The TGORConstraint is the GasRateConstraint formerly used only for lift gas
        WaterCutConstraintTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.WaterCutConstraint)
		TgorConstraintTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.TGORConstraint, PhysicalQuantityList.ftGOR)
        PgorConstraintTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.PGORConstraint, PhysicalQuantityList.ftGOR)
        injWaterConstraintTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.InjectionWaterConstraint, PhysicalQuantityList.ftLiquidRate)
        injGasConstraintTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.InjectionGasConstraint, PhysicalQuantityList.ftGasRate, 0.001)
        powerConstraintTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.PowerSuppliedConstraint)
        GHGConstraintTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.GhgConstraint)

        CO2FractionTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.CO2FractionConstraint)
        H2SFractionTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.H2SFractionConstraint)

        ' Split options
        With properties.TopChoke
            ' For fixed carry-through, each box shows 1 minus the stored factor. An
            ' OilCarryThroughFactor of 0.75 is therefore displayed as 0.25, and the captions say
            ' "Fraction".
            Select Case .FractionToStepParent

                Case Choke.FractionToStepParentOptions.FixedCarryThrough
                    FixedFractionsRadioButton.Checked = True
                    OilCarryThroughTextBox.Text = ConvertFromFieldToGuiUnitsString(1 - .OilCarryThroughFactor)
                    WaterCarryThroughTextBox.Text = ConvertFromFieldToGuiUnitsString(1 - .WaterCarryThroughFactor)
                    GasCarryThroughTextBox.Text = ConvertFromFieldToGuiUnitsString(1 - .GasCarryThroughFactor)
                    UdfCarryThroughTextBox.Text = ConvertFromFieldToGuiUnitsString(1 - .UdfCarryThroughFactor)

                    OilFractionLabel.Text = "Oil Fraction"
                    GasFractionLabel.Text = "Gas Fraction"
                    WaterFractionLabel.Text = "Water Fraction"
                    UdfFractionLabel.Text = GUINode.ParentModel.UdfName & " Fraction"
                    ' Chr(13) splits the note onto two lines.
                    FractionNotesLabel.Text = "(Specify values between zero and one. " & Chr(13) & "e.g.Set 'Total Gas Fraction' = 1 if the gas is separated and sent to Step-Parent)"

                ' For the variable options, the boxes show step-parent values in inverse units and
                ' the UDF box is blanked. The UDF caption is not changed in this branch.
                Case Else ' Choke.FractionToStepParentOptions.VariableFractions, or SingleVariableFraction
                    If (.FractionToStepParent = Choke.FractionToStepParentOptions.VariableFractions) Then
                        VariableFractionsRadioButton.Checked = True
                    Else
                        SingleVariableFractionRadioButton.Checked = True
                    End If

                    OilCarryThroughTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.ValueOfOilToStepParent, PhysicalQuantityList.ftInverseLiquid)
                    WaterCarryThroughTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.ValueOfWaterToStepParent, PhysicalQuantityList.ftInverseLiquid)
                    GasCarryThroughTextBox.Text = ConvertFromFieldToGuiUnitsString(properties.ValueOfGasToStepParent, PhysicalQuantityList.ftInverseGas)
                    UdfCarryThroughTextBox.Text = ""


                    OilFractionLabel.Text = "Oil Value"
                    GasFractionLabel.Text = "Gas Value"
                    WaterFractionLabel.Text = "Water Value"
                    FractionNotesLabel.Text = "(Values > 0 give priority to Step-Parent " & Chr(13) & "Values < 0 give priority to Parent; Value = 0 is neutral)"
            End Select
        End With

        ' Abandonment
        With properties.TopChoke
            AbandonmentOilRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.AbandonmentOilRate, PhysicalQuantityList.ftLiquidRate)
            AbandonmentGasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.AbandonmentGasRate, PhysicalQuantityList.ftGasRate, 0.001)
            AbandonmentWaterCutTextBox.Text = ConvertFromFieldToGuiUnitsString(.AbandonmentWaterCut)
            AbandonmentGorTextBox.Text = ConvertFromFieldToGuiUnitsString(.AbandonmentPGOR, PhysicalQuantityList.ftGOR)
        End With

        ' Transformation Factors
        ConversionCheckBox.Checked = properties.UseTransformationFactors

        ' Transformation factors are read in a separate step after the check box is set.
        ReadTransformationFactorsFromDataNode()

        ' Formats to five decimals with at least one integer digit, so 1.0234567 is shown as
        ' "1.02346".
        lblMassBalanceField.Text = DataNode.GasTransformation_MassOutDividedByMassIn.ToString("###0.00000")


        ' Passes the node's pictogram settings to the diagram editor for display.
        DiagramPropertiesEditor.PictogramPropsDisplayed = GUINode.PictogramProps

        ' This must come last because it depends on the states of the controls set above.
        UpdateFormEnabledControls() ' This updates the enabled status of various controls

    End Sub

    ''' <summary>
    ''' Rebuilds the parent and step-parent choices from non-base nodes in the same network. The
    ''' node itself and any node in GUINode.AllLowerNodes are excluded. The step-parent list starts
    ''' with a blank entry, meaning no step parent.
    ''' </summary>
    Private Sub UpdateParentAndStepParentComboBoxes()

        ParentNodeComboBox.Items.Clear()
        StepParentComboBox.Items.Clear()

        StepParentComboBox.Items.Add("")

        Dim ParentNetwork As Network = GUINode.ParentNetwork

        For Each node As Node In ParentNetwork.Nodes

            If Not node.NodeTypeIsBase Then
                If node IsNot GUINode And Not GUINode.AllLowerNodes.Contains(node) Then
                    ParentNodeComboBox.Items.Add(node.Name)
                    StepParentComboBox.Items.Add(node.Name)
                End If
            End If
        Next

        ' When the check box is ticked, non-base nodes from other networks of the same type are
        ' added. They go to the parent list only, so a step parent must come from this node's own
        ' network.
        If otherNetworkCheck.Checked Then

            ' Add the nodes in the other networks too
            Dim OtherNetwork As Network
            For Each OtherNetwork In GUINode.ParentModel.Networks
                If OtherNetwork IsNot ParentNetwork And OtherNetwork.NetworkType = ParentNetwork.NetworkType Then
                    For Each node As Node In OtherNetwork.Nodes
                        If Not node.NodeTypeIsBase Then
                            ParentNodeComboBox.Items.Add(node.Name)
                        End If
                    Next
                End If
            Next

        End If

        ' Items are added before the text is set so the current parent appears as a listed choice.
        ' This method is reached only for non-head nodes, whose ParentNode is read directly.
        ParentNodeComboBox.Text = GUINode.ParentNode.Name

        If GUINode.StepParentNode IsNot Nothing Then
            StepParentComboBox.Text = GUINode.StepParentNode.Name
        Else
            StepParentComboBox.Text = ""
        End If

        ' Both lists are resized after filling because their contents change with the network and
        ' the other-network option.
        ResizeDropDownWidthToFitItems(ParentNodeComboBox)
        ResizeDropDownWidthToFitItems(StepParentComboBox)

    End Sub


    ''' <summary>
    ''' Regularising the pressure calculation lists is this override's only step.
    ''' </summary>
    Friend Overrides Sub WriteFormDataToEntity()

        ' Sort out the pressure calculation lists
        DataNode.RegularisePressureCalcLists()

    End Sub

End Class
