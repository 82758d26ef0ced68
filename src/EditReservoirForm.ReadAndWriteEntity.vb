' Shows one reservoir's data in an edit form and writes the user's edits back to the model. The
' data covers name, hydrocarbon field, production model, table join, material balance, economic
' values and gas and oil composition. ReadFormDataFromEntity_EntitySpecificPortion fills the
' controls from GUIReservoir and DataReservoir, and every handler returns early while
' m_initialising or m_ReadingFormDataFromEntity is set, so filling the form writes nothing back.
' The radio buttons and the equation combo each write their own field as soon as they change.
' Leaving any other box runs WriteFormDataToEntity, which rewrites all the remaining boxes. The
' gas composition boxes recompute the other-gas fraction on each keystroke, and the
' specific-gravity button then reads that fraction.
Option Explicit On
Imports System.Collections.Generic
Partial Friend Class EditReservoirForm
	Inherits EditRunEntityForm

	''' <summary>
	''' These WithEvents controls are the join-point controls of the table production model.
	''' ReadFormDataFromEntity_EntitySpecificPortion fills them according to the table's index
	''' variable.
	''' </summary>
	Public WithEvents PointInHistoryLabel As System.Windows.Forms.Label
	Public WithEvents JoinHistoryCumText As System.Windows.Forms.TextBox
	Public WithEvents JoinHistoryCumUnitsLabel As System.Windows.Forms.Label
	Public WithEvents JoinCumLabel As System.Windows.Forms.Label
	Public WithEvents PointInTableLabel As System.Windows.Forms.Label
	Public WithEvents JoinDateLabel As System.Windows.Forms.Label
	Public WithEvents TableJoinStandardRadioButton As System.Windows.Forms.RadioButton
	Public WithEvents TableJoinSpecifiedRadioButton As System.Windows.Forms.RadioButton
	Public WithEvents JoinTableCumText As System.Windows.Forms.TextBox
	Public WithEvents JoinTableCumUnitsLabel As System.Windows.Forms.Label

	Public Sub New()
		MyBase.New()
		' m_initialising stays True while InitializeComponent sets the designer's initial values,
		' so the CheckedChanged, TextChanged and Validating handlers below return before they
		' touch DataReservoir.
		m_initialising = True
		Me.InitializeComponent()

		FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

		m_initialising = False

		' GasC_Text is built by inserting at the front, so it ends in order _GasC_Text_0 to
		' _GasC_Text_6. Index i then holds gas component i+1, which is why every loop over
		' components 1 to 7 uses g - 1.
		GasC_Text = New List(Of TextBox) From {
			_GasC_Text_6
		}
		GasC_Text.Insert(0, _GasC_Text_5)
		GasC_Text.Insert(0, _GasC_Text_4)
		GasC_Text.Insert(0, _GasC_Text_3)
		GasC_Text.Insert(0, _GasC_Text_2)
		GasC_Text.Insert(0, _GasC_Text_1)
		GasC_Text.Insert(0, _GasC_Text_0)

		'STORAGE OF POINTERS TO CONTROLS THAT ARE LATER PICKED UP VIA POLYMORHISM IN SUBROUTINES IN THE BASE CLASS
		m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox
		' The name is taken when the box is left (not on each keystroke), as in the other edit forms.
		AddHandler res_name.Validating, AddressOf EntityName_Validating


		' Both join date pickers use the program's stored date format, so the dates shown match
		' how dates are written elsewhere.
		JoinTableDateTimePicker.Format = DateTimePickerFormat.Custom
		JoinTableDateTimePicker.CustomFormat = FutureApp.StoredDateFormat 'Set the Custom Date Format of the DateTimePicker to the default stored date format

		JoinHistoryDateTimePicker.Format = DateTimePickerFormat.Custom
		JoinHistoryDateTimePicker.CustomFormat = FutureApp.StoredDateFormat 'Set the Custom Date Format of the DateTimePicker to the default stored date format

		'---------------------------------------------------------------------------------------
		fMainForm.SetHelpTopicID(Me, 1044)

		fMainForm.SetHelpTopicID(MainDataTab, 1030)
		fMainForm.SetHelpTopicID(VolsAndPropsTab, 1034)
		fMainForm.SetHelpTopicID(ObjectiveTab, 1039)
		fMainForm.SetHelpTopicID(CompositionTab, 1026)
		fMainForm.SetHelpTopicID(RemarksTab, 1123)
	End Sub
	''' <summary>
	'''GUIReservoir is a Get-only property, this prevents you changing the GUIReservoir pointer via this property.
	'''To change the Reservoir pointer
	'''  1) Change the MyEntity pointer
	'''  2) Run the SetMyEntitiesPointerAccordingToTheEntityName routing to set the Reservoir and other pointers
	''' </summary>
	Public ReadOnly Property GUIReservoir() As Reservoir
		Get
			' MyModelEntity is converted to Reservoir by the implicit narrowing VB allows without
			' Option Strict On. An entity of any other type raises InvalidCastException here.
			Return MyModelEntity
		End Get
	End Property
	''' <summary>
	'''DataReservoir is a Get-only property, this prevents you changing the DataReservoir pointer via this property.
	'''To change the Reservoir pointer
	'''  1) Change the MyEntity pointer
	'''  2) Run the SetMyEntitiesPointerAccordingToTheEntityName routing to set the DataReservoir and other pointers
	''' </summary>
	Public ReadOnly Property DataReservoir() As ReservoirProperties
		Get
			Return MyScenarioEntity
		End Get
	End Property
	''' <summary>
	''' OtherGasLabel gets whatever is left of 1 after the seven components, CO2, N2 and H2S are
	''' added up. H2S is divided by 1,000,000 because its box holds a millionths figure. For
	''' example, components summing to 0.9, CO2 0.05, N2 0.03 and H2S 2000 give 0.982, so the label
	''' shows 0.018.
	''' </summary>
	Private Sub CalculateOtherGasMoleFraction()
		' On Error Resume Next skips any statement that fails while the user is still typing, so a
		' half-typed box does not raise an error on every keystroke.
		On Error Resume Next

		Dim OtherGasMoleFraction As Double
		For G As Short = 1 To 7
			OtherGasMoleFraction = OtherGasMoleFraction + ftCDbl(GasC_Text(G - 1).Text)
		Next

		OtherGasMoleFraction = OtherGasMoleFraction + ftCDbl(CO2_Text.Text)
		OtherGasMoleFraction = OtherGasMoleFraction + ftCDbl(N2_Text.Text)
		OtherGasMoleFraction = OtherGasMoleFraction + (ftCDbl(H2S_Text.Text) / 1000000.0)

		' A remainder within 1e-9 of zero is shown as exactly 0, which keeps rounding residue out
		' of the label. A total above 1 is not clamped, so it gives a negative remainder.
		If System.Math.Abs(1 - OtherGasMoleFraction) > 0.000000001 Then
			OtherGasLabel.Text = CStr(1 - OtherGasMoleFraction)
		Else
			OtherGasLabel.Text = CStr(0)
		End If
	End Sub

	''' <summary>
	''' Computes specific gravity as a weighted sum of the composition boxes. It reads the other-gas
	''' fraction from OtherGasLabel, so it depends on CalculateOtherGasMoleFraction having run
	''' through the TextChanged handler.
	''' </summary>
	Private Sub CalculateSGButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CalculateSGButton.Click
		Dim GasC(7) As Double
		Dim SpecGrav As Double
		Dim MolecularWeight As Double

		MolecularWeight = 18.01528 'This is the mol weight of Water  Heavy Oil Addition - For consistency the gas gravity calculation is calculated here like in FUTUREf90 and IO_SP.f 23 Jan 2005

		Try

			GasC(1) = 0.554 'From table, section 5.7
			GasC(2) = 1.048
			GasC(3) = 1.55
			GasC(4) = 2.11
			GasC(5) = 2.487
			GasC(6) = 2.973
			GasC(7) = 3.938

			' When components 6 and 7 are both zero, component 5 takes the weight of component 6
			' (2.973) in place of its own 2.487.
			If (ftCDbl(GasC_Text(5).Text) + ftCDbl(GasC_Text(6).Text)) = 0 Then
				GasC(5) = GasC(6)
			End If

			For i As Short = 1 To 7
				SpecGrav += GasC(i) * ftCDbl(GasC_Text(i - 1).Text)
			Next

			Dim CO2Fraction As Double = ftCDbl(CO2_Text.Text)
			Dim N2Fraction As Double = ftCDbl(N2_Text.Text)
			Dim H2SFraction As Double = 0.000001 * ftCDbl(H2S_Text.Text)
			Dim OtherFraction As Double = ftCDbl(OtherGasLabel.Text)

			' Each non-hydrocarbon fraction is weighted by its molecular weight over 28.97, the
			' molecular weight of air.
			SpecGrav += CO2Fraction * 44.01 / 28.97
			SpecGrav += N2Fraction * 28.0134 / 28.97
			SpecGrav += H2SFraction * 34.07 / 28.97
			SpecGrav += OtherFraction * MolecularWeight / 28.97


			' The corrections are taken off and the result is divided by the hydrocarbon share, 1
			' minus the four non-hydrocarbon fractions. If those fractions add up to 1, the Double
			' division gives infinity or NaN instead of throwing, and CStr puts that into the box.
			SpecGrav = (SpecGrav - 1.1767 * H2SFraction - 1.5196 * CO2Fraction - 0.9672 * N2Fraction - 0.622 * OtherFraction) / (1 - H2SFraction - CO2Fraction - N2Fraction - OtherFraction)

			SpecGrav_Text.Text = CStr(SpecGrav)

		Catch ex As Exception
			ErrorsFromGUI(True, ex, "", Nothing)

		End Try

	End Sub

	''' <summary>
	''' One handler serves every composition box, so OtherGasLabel stays current on each keystroke
	''' and not only when a box is left.
	''' </summary>
	Private Sub CO2_Text_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CO2_Text.TextChanged,
		N2_Text.TextChanged, H2S_Text.TextChanged, _GasC_Text_0.TextChanged, _GasC_Text_1.TextChanged, _GasC_Text_2.TextChanged,
		_GasC_Text_3.TextChanged, _GasC_Text_4.TextChanged, _GasC_Text_5.TextChanged, _GasC_Text_6.TextChanged
		CalculateOtherGasMoleFraction()
	End Sub

	Private Sub ProductionModelOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
		Handles NoneOptionButton.CheckedChanged, DeclineOptionButton.CheckedChanged, TableOptionButton.CheckedChanged
		Try
			' Only the chosen model's group is editable, also while the form is being filled.
			DeclineModelGroupBox.Enabled = DeclineOptionButton.Checked
			TableModelGroupBox.Enabled = TableOptionButton.Checked
			' The checks above this line still run while the form is being filled, so the group
			' boxes match the model that was read.
			If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub
			' CheckedChanged also fires on the button being unchecked; only the checked one writes.
			If Not CType(sender, RadioButton).Checked Then Exit Sub
			If sender Is DeclineOptionButton Then
				DataReservoir.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline
			ElseIf sender Is TableOptionButton Then
				DataReservoir.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table
			Else
				DataReservoir.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.None
			End If
			' The model changes first and the completion events are raised after, so listeners see
			' the new production model type. On failure the exception-handling variant is raised
			' instead.
			MyModelEntity.RaiseUserActionCompletionEvents(Me)
		Catch ex As Exception
			ErrorsFromGUI(True, ex, "", Nothing)
			MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
		End Try
	End Sub

	''' <summary>
	''' Works like ProductionModelOption_CheckedChanged. Only the button that becomes checked sets
	''' the table's index variable, and the gas and oil choices map to ftProdGas and ftOil.
	''' </summary>
	Private Sub IndexVariableOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
		Handles DateIndexVariableOption.CheckedChanged, gasIndexVariableOption.CheckedChanged, oilIndexVariableOption.CheckedChanged
		Try
			If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub
			If Not CType(sender, RadioButton).Checked Then Exit Sub
			If sender Is DateIndexVariableOption Then
				DataReservoir.ProductionModel.TableFromProfile.SetIndexVariable(Module1.TableIndexVariables.ftOADate)
			ElseIf sender Is gasIndexVariableOption Then
				DataReservoir.ProductionModel.TableFromProfile.SetIndexVariable(Module1.TableIndexVariables.ftProdGas)
			Else
				DataReservoir.ProductionModel.TableFromProfile.SetIndexVariable(Module1.TableIndexVariables.ftOil)
			End If
			MyModelEntity.RaiseUserActionCompletionEvents(Me)
		Catch ex As Exception
			ErrorsFromGUI(True, ex, "", Nothing)
			MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
		End Try
	End Sub

	Private Sub CorrelationButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CorrelationButton.Click
		Dim Corr() As Double
		Dim Gravity As Double
		Dim CO2 As Double
		Dim N2 As Double
		Dim H2S As Double

		Try

			' The H2S box value goes to GasCompositionFunction as displayed, in millionths, and is
			' not divided by 1,000,000 as it is when stored.
			Gravity = ftCDbl(SpecGrav_Text.Text)
			CO2 = ftCDbl(CO2_Text.Text)
			N2 = ftCDbl(N2_Text.Text)
			H2S = ftCDbl(H2S_Text.Text)
			Corr = FutureApp.GasCompositionFunction(Gravity, CO2, N2, H2S, GasCompositionCorrelation.ft2004AddaxOML123)

			' Corr is read at indexes 1 to 7 only. Each assignment fires TextChanged, so the
			' other-gas fraction is recomputed as the boxes fill.
			For G As Short = 1 To 7
				GasC_Text(G - 1).Text() = CStr(Corr(G))
			Next G

			' Checking the box fires CheckedChanged into FormBoxes_Validating only when its state
			' actually changes. The explicit WriteGasCompositionToEntity call then makes sure the
			' new components are stored even if the box was already checked.
			EstimatedGasCompCheck.CheckState = CheckState.Checked
			WriteGasCompositionToEntity()
		Catch ex As Exception
			ErrorsFromGUI(True, ex, "", Nothing)

		End Try

	End Sub
	Private Sub equationCombo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles equationCombo.SelectedIndexChanged
		Try
			If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub

			' The combo is matched by its text. Any text other than the three names, including an
			' empty one, selects the C curve.
			Select Case equationCombo.Text
				Case "Exponential"
					DataReservoir.ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftExponential
				Case "Hyperbolic"
					DataReservoir.ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftHyperbolic
				Case "Harmonic"
					DataReservoir.ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftHarmonic
				Case Else
					DataReservoir.ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftCcurve
					'The default is the C curve.
			End Select
			'--------------------------------------------------------------------
			'Since this finishes some actions but does nto update values on screen, do not use the .AnyUpdate type of action completion
			MyModelEntity.RaiseUserActionCompletionEvents(Me)
			'--------------------------------------------------------------------
		Catch ex As Exception
			ErrorsFromGUI(True, ex, "", Nothing)
			MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
		End Try
	End Sub
	''' <summary>
	''' Unit captions and the field list are refreshed for each entity before its data is shown. The
	''' name box and field combo get commonPropertiesColor to mark them apart from the scenario data
	''' boxes.
	''' </summary>
	Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
		UpdateFormLabels()
		SetupHCFieldsComboBox()
		Me.res_name.BackColor = commonPropertiesColor
		HCFieldComboBox.BackColor = commonPropertiesColor
	End Sub
	Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
		' Values converted as in ReservoirPresentationModel, so a value read and written back is unchanged.
		res_name.Text = GUIReservoir.Name
		HCFieldComboBox.Text = GetEntityNameOrDefault(GUIReservoir.HCField)
		With DataReservoir
			' NaN is shown as an empty box. Otherwise the stored value is shown multiplied by
			' 1000, matching the "per 1000" unit caption, and the write divides by 1000 again.
			reservesPressDepText.Text = If(Double.IsNaN(.ReservesPressureDependency), "", ConvertFromFieldToGuiUnitsString(.ReservesPressureDependency * 1000.0, PhysicalQuantityList.ftOther, 14.503774389728312, 1.0))
			' Setting a radio button fires ProductionModelOption_CheckedChanged, which enables the
			' matching group box but returns before writing, because the form is being read.
			Select Case .ProductionModel.ProductionModelType
				Case ProductionModel.ProductionModelTypes.Decline : DeclineOptionButton.Checked = True
				Case ProductionModel.ProductionModelTypes.Table : TableOptionButton.Checked = True
				Case Else : NoneOptionButton.Checked = True
			End Select
			With .ProductionModel.OilWaterDeclineModel.CutModel
				' Choose is 1-based, so Equation values 0 to 3 map to the four names in order. A
				' value outside that range gives Nothing, which leaves the combo empty.
				equationCombo.Text = Choose(.Equation + 1, "Exponential", "Hyperbolic", "Harmonic", "C-curve")
				' The same box shows MovableHCIIP for the C curve and TechnicalUR for the other
				' equations. WriteFormDataToEntity follows the same choice, so the box always
				' writes back to the field it was read from.
				res_techres.Text = ConvertFromFieldToGuiUnitsString(If(.Equation = DeclineModel.DeclineEquation.ftCcurve, .MovableHCIIP, .TechnicalUR) / 1000000.0, PhysicalQuantityList.ftLiquidCumulative)
				res_plateau.Text = ConvertFromFieldToGuiUnitsString(.PlateauFraction)
				' The box shows the non-hydrocarbon share. A HydrocarbonCutOnPlateau of 0.8 is
				' shown as 0.2, and the write turns 0.2 back into 0.8.
				res_bsw.Text = ConvertFromFieldToGuiUnitsString(1.0 - .HydrocarbonCutOnPlateau)
				res_a.Text = ConvertFromFieldToGuiUnitsString(.ac)
				' res_b is shared the same way: bh for the hyperbolic equation and bc for all the
				' others.
				res_b.Text = ConvertFromFieldToGuiUnitsString(If(.Equation = DeclineModel.DeclineEquation.ftHyperbolic, .bh, .bc))
				res_c.Text = ConvertFromFieldToGuiUnitsString(.cc)
				res_area.Text = ConvertFromFieldToGuiUnitsString(.Area)
			End With
			With .ProductionModel.TableFromProfile
				tableRunNameBox.Text = If(.Run Is Nothing, "", .Run.LongName)
				FillEntityNameComboBox(.Run, resEntityNameCombo.Items)
				resEntityNameCombo.Text = .EntityName
				' Join values are shown in three ways. With a date index, the cumulatives are
				' shown raw through CStr and the two dates go into the pickers. With a gas or oil
				' index, the cumulatives are unit-converted and the pickers are left as they were.
				If .JoinOption = TableFromDbProfile.TableJoinOptions.SpecifyPoints Then TableJoinSpecifiedRadioButton.Checked = True Else TableJoinStandardRadioButton.Checked = True
				Select Case DataReservoir.ProductionModel.Table.IndexVariable
					Case TableIndexVariables.ftOADate
						DateIndexVariableOption.Checked = True
						JoinTableCumText.Text = CStr(.JoinTableCumulative)
						JoinHistoryCumText.Text = CStr(.JoinHistoricalCumulative)
						JoinTableDateTimePicker.Value = .JoinTableDate
						JoinHistoryDateTimePicker.Value = .JoinHistDate
					Case TableIndexVariables.ftProdGas
						gasIndexVariableOption.Checked = True
						JoinTableCumText.Text = ConvertFromFieldToGuiUnitsString(.JoinTableCumulative, PhysicalQuantityList.ftGasCumulative, 0.000000001, 0.000001)
						JoinHistoryCumText.Text = ConvertFromFieldToGuiUnitsString(.JoinHistoricalCumulative, PhysicalQuantityList.ftGasCumulative, 0.000000001, 0.000001)
					Case Else
						oilIndexVariableOption.Checked = True
						JoinTableCumText.Text = ConvertFromFieldToGuiUnitsString(.JoinTableCumulative, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
						JoinHistoryCumText.Text = ConvertFromFieldToGuiUnitsString(.JoinHistoricalCumulative, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
				End Select
			End With
			With .MaterialBalance
				If .UseForReservoirPressure Then MaterialBalanceRadioButton.Checked = True Else PressuresFromTableRadioButton.Checked = True
				matbaloil.Text = ConvertFromFieldToGuiUnitsString(.STOIIP / 1000000.0, PhysicalQuantityList.ftLiquidCumulative)
				GIIPTextBox.Text = ConvertFromFieldToGuiUnitsString(.GIIP / 1000000.0, PhysicalQuantityList.ftGasCumulative, 0.001)
				' The free-gas box is derived as GIIP minus SGIIP. For example, 5e9 and 2e9 give
				' 3e9 before scaling. WriteFormDataToEntity never reads it back.
				FGIIPTextBox.Text = ConvertFromFieldToGuiUnitsString((.GIIP - .SGIIP) / 1000000.0, PhysicalQuantityList.ftGasCumulative, 0.001)
				SGIIPvalueLabel.Text = ConvertFromFieldToGuiUnitsString(.SGIIP / 1000000.0, PhysicalQuantityList.ftGasCumulative, 0.001)
				matbalwater.Text = ConvertFromFieldToGuiUnitsString(.WIIP / 1000000.0, PhysicalQuantityList.ftLiquidCumulative)
				matbalrestemp.Text = ConvertFromFieldToGuiUnitsString(.ResTemp, PhysicalQuantityList.ftTemperature)
				matbalinitrespress.Text = ConvertFromFieldToGuiUnitsString(.InitResPress, PhysicalQuantityList.ftPressure)
				matbaloilfvf.Text = ConvertFromFieldToGuiUnitsString(.OilFVF)
				matbalgor.Text = ConvertFromFieldToGuiUnitsString(.InitialSolutionGOR, PhysicalQuantityList.ftGOR)
				matBalCgr.Text = ConvertFromFieldToGuiUnitsString(.InitialCGR, PhysicalQuantityList.ftCGR, 1000.0, 1000.0)
				matbalbubble.Text = ConvertFromFieldToGuiUnitsString(.BubblePointPressure, PhysicalQuantityList.ftPressure)
				matbaloilcompressibility.Text = ConvertFromFieldToGuiUnitsString(.OilCompressibilityAboveBubblePt, PhysicalQuantityList.ftOther, 14.503774389728312)
				matbalporecompressibility.Text = ConvertFromFieldToGuiUnitsString(.PoreCompressibility, PhysicalQuantityList.ftOther, 14.503774389728312)
				' An empty box means FixedFGLR is off.
				matbalfreegasliqratio.Text = If(.FixedFGLR, ConvertFromFieldToGuiUnitsString(.EquilibriumFreeGasLiquidRatio, PhysicalQuantityList.ftGOR), "")
			End With
			' The extra factor on each economic value is the reciprocal of the factor used for the
			' same value in WriteFormDataToEntity (6.2898… against 0.158987, and 35.315 against
			' 0.0283166), so the values match across a read and write.
			resoilvalue.Text = ConvertFromFieldToGuiUnitsString(.OilValue, PhysicalQuantityList.ftOther, 6.289822438312567)
			reswatervalue.Text = ConvertFromFieldToGuiUnitsString(.WaterValue, PhysicalQuantityList.ftOther, 6.289822438312567)
			resgasvalue.Text = ConvertFromFieldToGuiUnitsString(.GasValue, PhysicalQuantityList.ftOther, 35.314999996525)
			WaterInjectionValueBox.Text = ConvertFromFieldToGuiUnitsString(.WaterInjectionValue, PhysicalQuantityList.ftOther, 6.289822438312567)
			GasInjectionValueBox.Text = ConvertFromFieldToGuiUnitsString(.GasInjectionValue, PhysicalQuantityList.ftOther, 35.314999996525)
			resliftgascost.Text = ConvertFromFieldToGuiUnitsString(.LiftGasCost, PhysicalQuantityList.ftOther, 35.314999996525)
			For g As Integer = 1 To 7
				GasC_Text(g - 1).Text = CStr(.GasComposition.Ci(g))
			Next g
			CO2_Text.Text = CStr(.GasComposition.CO2)
			N2_Text.Text = CStr(.GasComposition.N2)
			' H2S is stored as a fraction and shown multiplied by 1,000,000. For example, 0.0005
			' is shown as 500.
			H2S_Text.Text = CStr(1000000.0 * .GasComposition.H2S)
			SpecGrav_Text.Text = CStr(.GasComposition.SpecificGravity)
			EstimatedGasCompCheck.Checked = .GasCompBasedOnCorrelation
			OilGravityText.Text = ConvertFromFieldToGuiUnitsString(.OilComposition.SpecificGravity, PhysicalQuantityList.ftOilDensity)
		End With
	End Sub

	''' <summary>
	''' Name, production model, table choices, join points and equation are written by their own
	''' handlers as they change; this writes the remaining boxes.
	''' </summary>
	Friend Overrides Sub WriteFormDataToEntity()
		' The field is looked up by the name typed or picked. The blank first entry from
		' SetupHCFieldsComboBox is what the user picks to have no field.
		GUIReservoir.HCField = GUIReservoir.ParentModel.HCFieldFoundFromName(HCFieldComboBox.Text, False)
		With DataReservoir
			' 0.06894757 is the reciprocal of the 14.5037… used on reading, and the 0.001 undoes
			' the ×1000 applied when the value is displayed.
			.ReservesPressureDependency = 0.001 * ConvertFromGuiStringToFieldUnits(reservesPressDepText.Text, PhysicalQuantityList.ftOther, 0.06894757, 1.0)
			With .ProductionModel.OilWaterDeclineModel.CutModel
				' Equation is read from the model, which equationCombo_SelectedIndexChanged has
				' already updated. That is why res_techres and res_b go to the field that matches
				' the chosen equation.
				If .Equation = DeclineModel.DeclineEquation.ftCcurve Then
					.MovableHCIIP = ConvertFromGuiStringToFieldUnits(res_techres.Text, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0)
				Else
					.TechnicalUR = ConvertFromGuiStringToFieldUnits(res_techres.Text, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0)
				End If
				.PlateauFraction = ftCDbl(res_plateau.Text)
				.HydrocarbonCutOnPlateau = 1.0 - ftCDbl(res_bsw.Text)
				.ac = ftCDbl(res_a.Text)
				If .Equation = DeclineModel.DeclineEquation.ftHyperbolic Then .bh = ftCDbl(res_b.Text) Else .bc = ftCDbl(res_b.Text)
				.cc = ftCDbl(res_c.Text)
				.Area = ftCDbl(res_area.Text)
			End With
			.MaterialBalance.UseForReservoirPressure = MaterialBalanceRadioButton.Checked
			' All of the material balance inputs are passed together in one SetupOilGasWaterModel
			' call rather than set field by field. Because of this, a change to any one box
			' resubmits every other box's current text too.
			.MaterialBalance.SetupOilGasWaterModel(ConvertFromGuiStringToFieldUnits(matbaloil.Text, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0),
				ConvertFromGuiStringToFieldUnits(GIIPTextBox.Text, PhysicalQuantityList.ftGasCumulative, 1000000000.0, 1000000.0),
				ConvertFromGuiStringToFieldUnits(matbalwater.Text, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0),
				ConvertFromGuiStringToFieldUnits(matbalrestemp.Text, PhysicalQuantityList.ftTemperature),
				ConvertFromGuiStringToFieldUnits(matbalinitrespress.Text, PhysicalQuantityList.ftPressure),
				ftCDbl(matbaloilfvf.Text),
				ConvertFromGuiStringToFieldUnits(matbalgor.Text, PhysicalQuantityList.ftGOR),
				ConvertFromGuiStringToFieldUnits(matBalCgr.Text, PhysicalQuantityList.ftCGR, 0.001, 0.001),
				ConvertFromGuiStringToFieldUnits(matbalbubble.Text, PhysicalQuantityList.ftPressure),
				ConvertFromGuiStringToFieldUnits(matbaloilcompressibility.Text, PhysicalQuantityList.ftOther, 0.06894757),
				ConvertFromGuiStringToFieldUnits(matbalporecompressibility.Text, PhysicalQuantityList.ftOther, 0.06894757),
				ConvertFromGuiStringToFieldUnits(matbalfreegasliqratio.Text, PhysicalQuantityList.ftGOR))
			.OilValue = ConvertFromGuiStringToFieldUnits(resoilvalue.Text, PhysicalQuantityList.ftOther, 0.158987)
			.WaterValue = ConvertFromGuiStringToFieldUnits(reswatervalue.Text, PhysicalQuantityList.ftOther, 0.158987)
			.GasValue = ConvertFromGuiStringToFieldUnits(resgasvalue.Text, PhysicalQuantityList.ftOther, 0.02831657936)
			.WaterInjectionValue = ConvertFromGuiStringToFieldUnits(WaterInjectionValueBox.Text, PhysicalQuantityList.ftOther, 0.158987)
			.GasInjectionValue = ConvertFromGuiStringToFieldUnits(GasInjectionValueBox.Text, PhysicalQuantityList.ftOther, 0.02831657936)
			.LiftGasCost = ConvertFromGuiStringToFieldUnits(resliftgascost.Text, PhysicalQuantityList.ftOther, 0.02831657936)
			.OilComposition.SpecificGravity = ConvertFromGuiStringToFieldUnits(OilGravityText.Text, PhysicalQuantityList.ftOilDensity)
		End With
		' The gas composition is written last through the same routine that
		' CorrelationButton_Click uses.
		WriteGasCompositionToEntity()
	End Sub
	''' <summary>
	''' The boxes are also written as each is left, as the other boxes of the program's forms are,
	''' so that the form read again after another control's change keeps them. Text that is not a
	''' number is refused, as the node form's uptime refuses it, and the form read again shows the old value.
	''' </summary>
	Private Sub FormBoxes_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpecGrav_Text.Validating, CO2_Text.Validating, N2_Text.Validating, H2S_Text.Validating,
		_GasC_Text_0.Validating, _GasC_Text_1.Validating, _GasC_Text_2.Validating, _GasC_Text_3.Validating, _GasC_Text_4.Validating, _GasC_Text_5.Validating, _GasC_Text_6.Validating, EstimatedGasCompCheck.CheckedChanged,
		HCFieldComboBox.Validating, reservesPressDepText.Validating, res_techres.Validating, res_plateau.Validating, res_bsw.Validating, res_a.Validating, res_b.Validating, res_c.Validating, res_area.Validating,
		MaterialBalanceRadioButton.CheckedChanged, matbaloil.Validating, GIIPTextBox.Validating, matbalwater.Validating, matbalrestemp.Validating, matbalinitrespress.Validating, matbaloilfvf.Validating,
		matbalgor.Validating, matBalCgr.Validating, matbalbubble.Validating, matbaloilcompressibility.Validating, matbalporecompressibility.Validating, matbalfreegasliqratio.Validating,
		resoilvalue.Validating, reswatervalue.Validating, resgasvalue.Validating, WaterInjectionValueBox.Validating, GasInjectionValueBox.Validating, resliftgascost.Validating, OilGravityText.Validating
		' e is typed as EventArgs so that one handler can take both Validating (CancelEventArgs)
		' and CheckedChanged events. It never sets Cancel, so focus leaves a rejected box anyway.
		Try
			If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub
			' sender is an Object, so sender.Text is late-bound. Blank text is allowed through,
			' and only non-blank text that IsNumeric rejects raises the error. Check boxes and
			' radio buttons skip this test.
			If TypeOf sender Is TextBox AndAlso Trim(sender.Text) <> "" AndAlso Not IsNumeric(sender.Text) Then Throw New ApplicationException("Please enter a valid number.")
			' Every box that validates rewrites all the boxes, not only the sender. A box the user
			' did not touch therefore writes back the value it was last filled with.
			WriteFormDataToEntity()
		Catch ex As Exception
			ErrorsFromGUI(True, ex, "", Nothing)
			MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
		End Try
	End Sub
	''' <summary>
	''' This is the inverse of the composition part of the read. Components go to Ci(1..7) from
	''' GasC_Text(0..6), and H2S is divided back by 1,000,000.
	''' </summary>
	Private Sub WriteGasCompositionToEntity()
		With DataReservoir
			For g As Integer = 1 To 7
				.GasComposition.Ci(g) = ftCDbl(GasC_Text(g - 1).Text)
			Next g
			.GasComposition.CO2 = ftCDbl(CO2_Text.Text)
			.GasComposition.N2 = ftCDbl(N2_Text.Text)
			.GasComposition.H2S = ftCDbl(H2S_Text.Text) / 1000000.0
			.GasComposition.SpecificGravity = ftCDbl(SpecGrav_Text.Text)
			.GasCompBasedOnCorrelation = EstimatedGasCompCheck.Checked
		End With
	End Sub
	''' <summary>
	''' BeginUpdate and EndUpdate stop the combo from repainting while it is rebuilt. The blank
	''' first item lets the user choose no field.
	''' </summary>
	Private Sub SetupHCFieldsComboBox()
		With HCFieldComboBox
			.BeginUpdate()
			.Items.Clear()
			.Items.Add("") 'Start with a blank option
			' The field names are taken from the parent model each time, so fields added or
			' renamed since the last entity are listed.
			.Items.AddRange(Me.MyModelEntity.ParentModel.HCFields.Select(Function(x) x.Name).ToArray)
			.ResizeDropDownWidthToFitItems()
			.EndUpdate()
		End With
	End Sub
	Private Sub UpdateFormLabels()
		' UnitsLabel.IsMetric chooses between the metric and imperial captions. Label13's "per
		' 1000" matches the ×1000 scaling of reservesPressDepText.
		If Me.UnitsLabel.IsMetric Then
			Label16.Text = "MMsm3"
			Label13.Text = "Fraction per 1000 bar"
			Label32.Text = "MMsm3"
			SGIIPunitsLabel.Text = "Bsm3"
			FGIIPunitsLabel.Text = "Bsm3"
			GIIPunitsLabel.Text = "Bsm3"
			Label30.Text = "MM sm3"
			Label29.Text = "deg C"
			Label28.Text = "bara"
			Label27.Text = "rm3/sm3"
			Label26.Text = "ksm3/sm3"
			matBalCgrLabel.Text = "sm3/ksm3"
			Label25.Text = "bara"
			Label19.Text = "V/V per bar"
			Label18.Text = "V/V per bar"
			Label24.Text = "ksm3/sm3"
			Label47.Text = "Oil value (per sm3)"
			Label46.Text = "Water production value (per sm3)"
			_Label45_0.Text = "Gas production value (per ksm3)"
			Label48.Text = "Water injection value (per sm3)"
			Label49.Text = "Gas injection value (per ksm3)"
			Labl4.Text = "Lift gas cost (per ksm3)"
			LabelOilGravity.Text = String.Format("Oil density at surface conditions{0}(kg/m3)", System.Environment.NewLine)
		Else 'Imperial
			Label16.Text = "MMstb"
			Label13.Text = "Fraction per 1000 psi"
			Label32.Text = "MMstb"
			SGIIPunitsLabel.Text = "Bscf"
			FGIIPunitsLabel.Text = "Bscf"
			GIIPunitsLabel.Text = "Bscf"
			Label30.Text = "MM stb"
			Label29.Text = "deg F"
			Label28.Text = "psia"
			Label27.Text = "rb/stb"
			Label26.Text = "kscf/stb"
			matBalCgrLabel.Text = "stb/MMscf"
			Label25.Text = "psia"
			Label19.Text = "V/V per psi"
			Label18.Text = "V/V per psi"
			Label24.Text = "kscf/stb"
			Label47.Text = "Oil value (per stb)"
			Label46.Text = "Water production value (per stb)"
			_Label45_0.Text = "Gas production value (per kscf)"
			Label48.Text = "Water injection value (per stb)"
			Label49.Text = "Gas injection value (per kscf)"
			Labl4.Text = "Lift gas cost (per kscf)"
			LabelOilGravity.Text = String.Format("Oil density at surface conditions{0}(degrees API)", System.Environment.NewLine)
		End If
	End Sub
	''' <summary>
	''' Blanks every data box. Clearing the composition boxes fires TextChanged, so OtherGasLabel is
	''' recomputed from the empty boxes.
	''' </summary>
	Private Sub ClearTextboxes()
		tableRunNameBox.Text = ""
		resEntityNameCombo.Text = ""
		JoinTableCumText.Text = ""
		JoinHistoryCumText.Text = ""
		res_plateau.Text = ""
		res_bsw.Text = ""
		res_techres.Text = ""
		res_a.Text = ""
		res_b.Text = ""
		res_c.Text = ""
		res_area.Text = ""
		equationCombo.Text = ""
		matbalfreegasliqratio.Text = ""
		matbaloil.Text = ""
		SGIIPvalueLabel.Text = ""
		FGIIPTextBox.Text = ""
		GIIPTextBox.Text = ""
		matbalwater.Text = ""
		matbalrestemp.Text = ""
		matbalinitrespress.Text = ""
		matbaloilfvf.Text = ""
		matbalgor.Text = ""
		matbalbubble.Text = ""
		matbaloilcompressibility.Text = ""
		matbalporecompressibility.Text = ""
		resoilvalue.Text = ""
		reswatervalue.Text = ""
		resliftgascost.Text = ""
		resgasvalue.Text = ""
		WaterInjectionValueBox.Text = ""
		GasInjectionValueBox.Text = ""
		reservesPressDepText.Text = ""

		For g As Integer = 1 To 7
			GasC_Text(g - 1).Text() = ""
		Next g
		CO2_Text.Text = ""
		N2_Text.Text = ""
		H2S_Text.Text = ""
		SpecGrav_Text.Text = ""

		OilGravityText.Text = ""

		HCFieldComboBox.Text = ""

	End Sub

End Class
