' Shows the parent model's nodes as rows of an editable grid and copies edited rows back onto each
' node's scenario properties. CreateTableSpecificColumns declares the columns in named groups,
' SetupTable and SetupComboBoxes fill the browse and combo columns from the model's
' categorisations, networks and enums, ReadRowDataFromEntity fills a row from the NodeProperties
' kept in the row's Tag, and WriteRowDataToEntity writes that row back onto the same object. Read
' and write find cells by the header text given at creation and agree on the combo texts and unit
' multipliers, so a header, a combo entry or a multiplier changed on one side must be changed on
' the other. Gas rates, fixed step-parent fractions and several conversion factors are transformed
' on the way in and transformed back on the way out.
Option Explicit On

Imports FUTURE.EvvezoTaskDialog

''' <summary>
''' Extends the unbound table-edit form with the node columns, combo lists, cell-change handling and
''' row transfer; the grid itself, DGVEditTable, and AddColumn come from the base form.
''' </summary>
Public Class TableEditNodeForm
	Inherits TableEditFormUnbound

	''' <summary>
	''' Passes the parent model and the table title to the base form; columns and rows are built by
	''' the overrides below, not by the constructor.
	''' </summary>
	Public Sub New(ByVal Parent_Model As Model)
		MyBase.New(Parent_Model, "Nodes Table")
	End Sub

	''' <summary>
	''' Needs the columns from CreateTableSpecificColumns to exist already, because a lookup by a
	''' missing name returns Nothing and the following call would then throw. The pipeline column is
	''' pointed at the active model's database, so browsing from a cell lists pipelines, and then
	''' every combo list is filled.
	''' </summary>
	Protected Overloads Overrides Sub SetupTable()
		DirectCast(DGVEditTable.Columns("Pipeline Name"), DataGridViewTextBoxBrowseColumn).SetDatabaseAddressAndItemType(FutureApp.ActiveModel.Database.Address, EvvezoBrowser.TypesToOpen.Pipelines)
		SetupComboBoxes()
	End Sub

	''' <summary>
	''' A combo cell only accepts values that are in its item list, so each text
	''' ReadRowDataFromEntity puts into a combo cell, such as a blank step-parent or a category
	''' name, has to be listed here or the grid raises a DataError when the row is shown. The fixed
	''' strings added here are the ones WriteRowDataToEntity matches exactly.
	''' </summary>
	Private Sub SetupComboBoxes()
		' One combo per categorisation that applies to Node, found by the same
		' TextForTableEditColumn header used at creation; the blank first item lets a node have no
		' category, which the write turns into SetCategoryToNothing.
		For Each xCat As Categorisation In ParentModel(GetType(Node))
			Dim ComboColumn As DataGridViewComboBoxColumn = DGVEditTable.Columns(xCat.TextForTableEditColumn)
			ComboColumn.Items.Add("")
			For Each member As Category In xCat.Categories
				ComboColumn.Items.Add(member.Name)
			Next
		Next

		'For Parent and Step-Parent Nodes
		Dim ParentNode As DataGridViewComboBoxColumn = DGVEditTable.Columns("Parent Node")
		' Parent choices are the names of nodes from every network in the model, except nodes
		' whose NodeTypeIsBase is True. There is no blank item because only non-head rows fill
		' this cell, and they always show the current parent's name.
		ParentNode.Items.Clear()
		' Built once and reused for the step-parent list below, so both columns offer the same
		' names in the same order.
		Dim NodeNames As New List(Of String)
		For Each aNetwork As Network In ParentModel.Networks
			For Each aNode As Node In aNetwork.Nodes
				If aNode.NodeTypeIsBase = False Then NodeNames.Add(aNode.Name)
			Next
		Next
		ParentNode.Items.AddRange(NodeNames.ToArray)

		'For Step-Parent Node, there has to be an option for setting null
		Dim StepParent As DataGridViewComboBoxColumn = DGVEditTable.Columns("Step-Parent")
		' The blank item comes first; the read shows it when StepParentNode is Nothing and the
		' write turns it back into Nothing.
		StepParent.Items.Add("")
		StepParent.Items.AddRange(NodeNames.ToArray)

		Dim dgvComboColumn As DataGridViewComboBoxColumn = DGVEditTable.Columns("Sales Allocation Method")
		dgvComboColumn.Items.Clear()
		' These two texts come from SalesAllocationMethod.ToString on read and go through
		' Enum.Parse on write, so they must match the member names of Node.SalesAllocationMethods
		' exactly.
		dgvComboColumn.Items.AddRange(New Object() {"WellHeadRates", "FlowFromWellToNode"})
		'Add values for sales allocation categories
		Dim CatNames As New SortedSet(Of String)
		' Collects category names from categorisations that do not apply to Node; the node
		' categorisations are skipped by Continue For. The SortedSet keeps the list ordered and
		' drops repeats, so two categorisations that both hold a category named "North" give a
		' single "North" item.
		For Each xCat As Categorisation In ParentModel.Categorisations
			If xCat.AppliesToType = GetType(Node) Then Continue For
			For Each member As Category In xCat.Categories
				CatNames.Add(member.Name)
			Next
		Next

		'There's to be a null option to clear the setting in the grid
		Dim xItems As DataGridViewComboBoxCell.ObjectCollection = DirectCast(DGVEditTable.Columns("Sales Allocation Category"), DataGridViewComboBoxColumn).Items
		' Cleared, then a blank first item followed by the sorted names; the write treats blank or
		' whitespace text as no sales allocation category.
		xItems.Clear()
		xItems.Add("")
		xItems.AddRange(CatNames.ToArray)
		Dim TwoParentUptimeCombo As DataGridViewComboBoxColumn = DGVEditTable.Columns("Two-Parent Uptime Option")
		TwoParentUptimeCombo.Items.Clear()
		' The items are the enum's member names, which match TwoParentUptimeOption.ToString on
		' read and Enum.Parse on write, so a new enum member becomes a choice here without any
		' other change.
		For Each xName As String In [Enum].GetNames(GetType(NodeProperties.TwoParentUptimeOptions))
			TwoParentUptimeCombo.Items.Add(xName)
		Next
		' Only drops the local reference; the column and the items just added are not affected.
		TwoParentUptimeCombo = Nothing

		'PressureCalculation
		Dim PressureCalcTypeCombo As DataGridViewComboBoxColumn = DGVEditTable.Columns("Pressure Calculation")
		PressureCalcTypeCombo.Items.Clear()
		' Filled the same way from the PressureCalcTypes names, matching PressureCalcType.ToString
		' on read and Enum.Parse on write.
		For Each xName As String In [Enum].GetNames(GetType(NodeProperties.PressureCalcTypes))
			PressureCalcTypeCombo.Items.Add(xName)
		Next
		PressureCalcTypeCombo = Nothing

		'  "Manifold Pressure Constraint Type"
		Dim ManifoldPressureConstraintTypeCombo As DataGridViewComboBoxColumn = DGVEditTable.Columns("Manifold Pressure Constraint Type")
		ManifoldPressureConstraintTypeCombo.Items.Clear()
		' The same three texts that ConstraintTypeText returns and that the write's Select Case
		' accepts; any other text makes the write throw ApplicationException.
		ManifoldPressureConstraintTypeCombo.Items.AddRange(New Object() {"Maximum", "Equals", "Minimum"})

		'"Line-end Pressure Constraint Type"
		Dim ThpConstraintTypeCombo As DataGridViewComboBoxColumn = DGVEditTable.Columns("Line-end Pressure Constraint Type")
		ThpConstraintTypeCombo.Items.Clear()
		' Same three texts and the same rule as the manifold list; the write keeps them in
		' ThpLimitType.
		ThpConstraintTypeCombo.Items.AddRange(New Object() {"Maximum", "Equals", "Minimum"})

		'"Uptime Calculation"
		Dim UptimeCombo As DataGridViewComboBoxColumn = DGVEditTable.Columns("Uptime Calculation")
		UptimeCombo.Items.Clear()
		' The write checks only for "Uptime = Factor"; any other text, including the first item
		' here, sets IsIndependentUptime to False.
		UptimeCombo.Items.AddRange(New Object() {"Parent Uptime x Factor", "Uptime = Factor"})

		Dim RateConstraintTypeCombo As DataGridViewComboBoxColumn = DGVEditTable.Columns("Type of Rate Constraint")
		RateConstraintTypeCombo.Items.Clear()
		' Same three constraint texts, mapped onto TopChoke.ConstraintType on write.
		RateConstraintTypeCombo.Items.AddRange(New Object() {"Maximum", "Equals", "Minimum"})

		Dim RateCalculationBasisAlternatives As DataGridViewComboBoxColumn = DGVEditTable.Columns("Applies to Operating or Calendar Day")
		RateCalculationBasisAlternatives.Items.Clear()
		' Only "Rate per Calendar Day" sets IsCalendarDayConstraint on write; every other text
		' counts as a rate per operating day.
		RateCalculationBasisAlternatives.Items.AddRange(New Object() {"Rate per Operating Day", "Rate per Calendar Day"})

		Dim StepParentCalcCombo As DataGridViewComboBoxColumn = DGVEditTable.Columns("Step-Parent Calculation")
		StepParentCalcCombo.Items.Clear()
		' "Fixed Fractions" makes the three fraction columns hold step-parent shares; the write
		' tests for "Variable Fractions" by name and sends every other text, including "Single
		' Variable Fraction", to the single variable option.
		StepParentCalcCombo.Items.AddRange(New Object() {"Fixed Fractions", "Variable Fractions", "Single Variable Fraction"})

		Dim LiftGasSourceCombo As DataGridViewComboBoxColumn = DGVEditTable.Columns("Lift-gas supply method")
		LiftGasSourceCombo.Items.Clear()
		' Only "Lift-gas compressor" sets IsLiftGasCompressor on write; the read shows
		' "High-pressure wells" whenever it is False.
		LiftGasSourceCombo.Items.AddRange(New Object() {"Lift-gas compressor", "High-pressure wells"})

	End Sub

	''' <summary>
	''' The Udf headers are rebuilt from ParentModel.UdfName on every call, so creation, read and
	''' write find the same column only while UdfName stays the same; with UdfName "Tracer" this
	''' gives "Tracer Constraint".
	''' </summary>
	Private ReadOnly Property UdfRateConstraintColumnName As String
		Get
			Return ParentModel.UdfName & " Constraint"
		End Get
	End Property

	''' <summary>
	''' Header for the Udf objective value; with UdfName "Tracer" it is "Tracer value".
	''' </summary>
	Private ReadOnly Property UdfObjectiveValueColumnName As String
		Get
			Return ParentModel.UdfName & " value"
		End Get
	End Property

	''' <summary>
	''' Header for the Udf share sent to the step-parent, used only in fixed fraction mode by read
	''' and write.
	''' </summary>
	Private ReadOnly Property UdfFractionToStepParentColumnName As String
		Get
			Return ParentModel.UdfName & " to StepParent Fraction"
		End Get
	End Property

	''' <summary>
	''' Builds a conversion header "From to To" and replaces either argument equal to "udf" in any
	''' letter case with the model's UdfName. With UdfName "Tracer", ("Udf", "Gas") gives "Tracer to
	''' Gas" and ("Oil", "Udf") gives "Oil to Tracer"; other arguments pass through unchanged.
	''' </summary>
	Private Function TransFactorColumnName(ByVal FromFluid As String, ByVal ToFluid As String) As String
		If FromFluid.ToLower = "udf" Then FromFluid = ParentModel.UdfName
		If ToFluid.ToLower = "udf" Then ToFluid = ParentModel.UdfName
		Return FromFluid & " to " & ToFluid
	End Function

	''' <summary>
	''' Declares the node columns in display order. The third argument is the group name, the fourth
	''' the unit label shown with the column, and the fifth is True only for Scenario, Node Name,
	''' Network and Well-count, none of which the write reads back. The header texts given here are
	''' the keys every other method in the form uses to find cells.
	''' </summary>
	Protected Overrides Sub CreateTableSpecificColumns()
		Dim ReadOnlyGroup As String = "Frozen"
		AddColumn("Scenario", ColumnTypes.Text, ReadOnlyGroup, "", True)
		AddColumn("Node Name", ColumnTypes.Text, ReadOnlyGroup, "", True)
		AddColumn("Network", ColumnTypes.Text, ReadOnlyGroup, "", True)
		Dim gpName As String
		gpName = "Basic"
		AddColumn("Enabled", ColumnTypes.Check, gpName, "", False)
		'Add combos for each categorisation
		For Each CategoriseName As Categorisation In ParentModel(GetType(Node))
			AddColumn(CategoriseName.TextForTableEditColumn, ColumnTypes.ComboBox, gpName, "", False)
		Next

		' Parent, step-parent and the reversible-flow boxes are filled and written only for
		' non-head nodes; on head-node rows they stay empty.
		AddColumn("Parent Node", ColumnTypes.ComboBox, gpName, "", False)
		AddColumn("Reversible Parent Flow", ColumnTypes.Check, gpName, "", False)
		AddColumn("Step-Parent", ColumnTypes.ComboBox, gpName, "", False)
		AddColumn("Reversible Step-Parent Flow", ColumnTypes.Check, gpName, "", False)
		AddColumn("Uptime Factor", ColumnTypes.Fraction, gpName, "", False)
		AddColumn("Uptime Calculation", ColumnTypes.ComboBox, gpName, "", False)
		AddColumn("Two-Parent Uptime Option", ColumnTypes.ComboBox, gpName, "", False)
		' Display only: the read fills it from TotalWellCount and the write never reads it, unlike
		' Max. Active Well Count below.
		AddColumn("Well-count", ColumnTypes.Number, gpName, "", True)
		AddColumn("Max. Active Well Count", ColumnTypes.Number, gpName, "", False)
		AddColumn("KeyNode", ColumnTypes.Check, gpName, "", False)

		'Constraints
		gpName = "Constraints"
		AddColumn("Type of Rate Constraint", ColumnTypes.ComboBox, gpName, "", False)
		AddColumn("Applies to Operating or Calendar Day", ColumnTypes.ComboBox, gpName, "", False)
		' Liquid rates carry the LiqRate label and pass no extra multipliers, while the gas rate
		' columns with the GasRate_k label pass 0.001 on read and 1000 on write.
		AddColumn("Oil Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.LiqRate, False)
		AddColumn("Water Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.LiqRate, False)
		AddColumn("Liquid Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.LiqRate, False)
		AddColumn("Total Gas Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.GasRate_k, False)
		AddColumn("Lift Gas Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.GasRate_k, False)
		AddColumn("Lift Gas Used Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.GasRate_k, False)
		AddColumn("Minimum TGLR", ColumnTypes.Number, gpName, m_UnitLabel.GasToLiqRatio, False)
		AddColumn("Produced Gas Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.GasRate_k, False)
		' The Udf column takes its header from UdfRateConstraintColumnName and its unit text from
		' the model rather than from m_UnitLabel.
		AddColumn(UdfRateConstraintColumnName, ColumnTypes.Number, gpName, ParentModel.UdfRateUnitsString, False)
		AddColumn("Water-cut Constraint", ColumnTypes.Number, gpName, "Fraction", False)
		AddColumn("TGOR Constraint", ColumnTypes.Number, gpName, m_UnitLabel.GasToLiqRatio, False)
		AddColumn("PGOR Constraint", ColumnTypes.Number, gpName, m_UnitLabel.GasToLiqRatio, False)
		AddColumn("Injection Water Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.LiqRate, False)
		AddColumn("Injection Gas Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.GasRate_k, False)
		AddColumn("Power Supplied Constraint", ColumnTypes.Number, gpName, m_UnitLabel.PowerRate, False)
		AddColumn("Greenhouse Gases Rate Constraint", ColumnTypes.Number, gpName, m_UnitLabel.GhgRate, False)
		AddColumn("CO2 Fraction Constraint", ColumnTypes.Fraction, gpName, "", False)
		AddColumn("H2S Fraction Constraint", ColumnTypes.Fraction, gpName, "", False)

		'Power
		gpName = "Power"
		AddColumn("Generates power", ColumnTypes.Check, gpName, "", False)
		AddColumn("Fuel gas consumption", ColumnTypes.Number, gpName, m_UnitLabel.GasRatePerPower, False)
		AddColumn("Fuel oil consumption", ColumnTypes.Number, gpName, m_UnitLabel.LiquidRatePerPower, False)
		AddColumn("Power used base load", ColumnTypes.Number, gpName, m_UnitLabel.PowerRate, False)
		AddColumn("Power used for Oil", ColumnTypes.Number, gpName, m_UnitLabel.PowerPerLiquidRate, False)
		AddColumn("Power used for Water", ColumnTypes.Number, gpName, m_UnitLabel.PowerPerLiquidRate, False)
		AddColumn("Power used for Total Gas", ColumnTypes.Number, gpName, m_UnitLabel.PowerPerGasRate, False)
		AddColumn("Power used for Lift Gas", ColumnTypes.Number, gpName, m_UnitLabel.PowerPerGasRate, False)
		AddColumn("Power used for Injection Water", ColumnTypes.Number, gpName, m_UnitLabel.PowerPerLiquidRate, False)
		AddColumn("Power used for Injection Gas", ColumnTypes.Number, gpName, m_UnitLabel.PowerPerGasRate, False)

		'Split fractions
		gpName = "Split"
		AddColumn("Step-Parent Calculation", ColumnTypes.ComboBox, gpName, "", False)
		' No unit label, because the meaning of these cells changes with Step-Parent Calculation:
		' an unconverted share in fixed mode, a converted per-volume value in the two variable
		' modes.
		AddColumn("OilToStepParent Fraction/Value", ColumnTypes.Number, gpName, "", False)
		AddColumn("WaterToStepParent Fraction/Value", ColumnTypes.Number, gpName, "", False)
		AddColumn("GasToStepParent Fraction/Value", ColumnTypes.Number, gpName, "", False)
		' Read and written only in fixed mode; in the variable modes the read leaves this cell
		' empty and the write does not touch the Udf factor.
		AddColumn(UdfFractionToStepParentColumnName, ColumnTypes.Number, gpName, "", False)

		gpName = "Abandonment"
		AddColumn("Abandonment Oil Rate", ColumnTypes.Number, gpName, m_UnitLabel.LiqRate, False)
		AddColumn("Abandonment Gas Rate", ColumnTypes.Number, gpName, m_UnitLabel.GasRate_k, False)
		AddColumn("Abandonment Water-cut", ColumnTypes.Fraction, gpName, "", False)
		AddColumn("Abandonment PGOR", ColumnTypes.Number, gpName, m_UnitLabel.GasToLiqRatio, False)

		'Pressures
		gpName = "Pressures"
		AddColumn("Pressure Calculation", ColumnTypes.ComboBox, gpName, "", False)
		AddColumn("Maximum Pressure Convergence Error", ColumnTypes.Number, gpName, m_UnitLabel.Pressure, False)
		AddColumn("Report Flow-Pressure Relation", ColumnTypes.Check, gpName, "", False)
		' The browse behaviour of this column is set up in SetupTable with the database address
		' and the pipeline item type.
		AddColumn("Pipeline Name", ColumnTypes.BrowseDB, gpName, "", False)
		AddColumn("Manifold Pressure Constraint Type", ColumnTypes.ComboBox, gpName, "", False)
		' A Text column rather than Number, but read and write both pass its value through the
		' pressure conversion.
		AddColumn("Pressure Constraint at Manifold", ColumnTypes.Text, gpName, m_UnitLabel.PressureAbs, False)
		AddColumn("Line-end Pressure Constraint Type", ColumnTypes.ComboBox, gpName, "", False)
		AddColumn("Pressure Constraint at Line-end", ColumnTypes.Text, gpName, m_UnitLabel.PressureAbs, False)
		AddColumn("Controllable Pressure Drop", ColumnTypes.Check, gpName, "", False)
		AddColumn("Bhp Constant", ColumnTypes.Number, gpName, m_UnitLabel.PressureAbs, False)
		AddColumn("dBhp/dThp", ColumnTypes.Number, gpName, m_UnitLabel.PressureToPressureRatio, False)
		AddColumn("dBhp/dOil", ColumnTypes.Number, gpName, m_UnitLabel.PressurePerLiquidRate, False)
		AddColumn("dBhp/dWater", ColumnTypes.Number, gpName, m_UnitLabel.PressurePerLiquidRate, False)
		AddColumn("dBhp/dGas", ColumnTypes.Number, gpName, m_UnitLabel.PressurePerGasRate, False)
		AddColumn("Scale rate constraints to pressure", ColumnTypes.Check, gpName, "", False)
		AddColumn("Scaling Reference Pressure", ColumnTypes.Number, gpName, m_UnitLabel.PressureAbs, False)
		AddColumn("Scaling Fraction at Zero Pressure", ColumnTypes.Number, gpName, "", False)

		'Sales allocation
		gpName = "Sales"
		AddColumn("Sales Point", ColumnTypes.Check, gpName, "", False)
		AddColumn("Sales Allocation Method", ColumnTypes.ComboBox, gpName, "", False)
		AddColumn("Sales Allocation Category", ColumnTypes.ComboBox, gpName, "", False)

		gpName = "Objective Function"
		AddColumn("Oil Value", ColumnTypes.Number, gpName, m_UnitLabel.perLiqVol, False)
		AddColumn("Water Production Value", ColumnTypes.Number, gpName, m_UnitLabel.perLiqVol, False)
		AddColumn("Gas Production Value", ColumnTypes.Number, gpName, m_UnitLabel.perGasVol, False)
		AddColumn(UdfObjectiveValueColumnName, ColumnTypes.Number, gpName, ParentModel.UdfPerVolUnitsString, False)
		AddColumn("Power Cost", ColumnTypes.Number, gpName, m_UnitLabel.perPowerProduced, False)
		' This header text is also the key used by ReadRowDataFromEntity and WriteRowDataToEntity,
		' so any change has to be made in all three places.
		AddColumn("Greenhose Gas Cost", ColumnTypes.Number, gpName, m_UnitLabel.perGHG, False)

		'Conversion factors
		gpName = "Conversion"
		AddColumn("Apply Fluid Conversion", ColumnTypes.Check, gpName, "", False)
		' The V/V factors are shown and written as plain numbers with CDbl, with no unit
		' conversion in either direction.
		AddColumn("Gas To Gas", ColumnTypes.Number, gpName, "V/V", False)
		AddColumn("Gas To Oil", ColumnTypes.Number, gpName, m_UnitLabel.LiqToGasRatio, False)
		AddColumn("Gas To Water", ColumnTypes.Number, gpName, m_UnitLabel.LiqToGasRatio, False)
		' The Udf conversion headers come from TransFactorColumnName, so they follow the model's
		' UdfName.
		AddColumn(TransFactorColumnName("Gas", "Udf"), ColumnTypes.Number, gpName, ParentModel.UdfGasWeightUnitsString, False)
		AddColumn("Oil To Gas", ColumnTypes.Number, gpName, m_UnitLabel.GasToLiqRatio, False)
		AddColumn("Oil To Oil", ColumnTypes.Number, gpName, "V/V", False)
		AddColumn("Oil To Water", ColumnTypes.Number, gpName, "V/V", False)
		AddColumn(TransFactorColumnName("Oil", "Udf"), ColumnTypes.Number, gpName, ParentModel.UdfLiquidWeightUnitsString, False)
		AddColumn("Water To Gas", ColumnTypes.Number, gpName, m_UnitLabel.GasToLiqRatio, False)
		AddColumn("Water To Oil", ColumnTypes.Number, gpName, "V/V", False)
		AddColumn("Water To Water", ColumnTypes.Number, gpName, "V/V", False)
		AddColumn(TransFactorColumnName("Water", "Udf"), ColumnTypes.Number, gpName, ParentModel.UdfLiquidWeightUnitsString, False)
		AddColumn(TransFactorColumnName("Udf", "Gas"), ColumnTypes.Number, gpName, ParentModel.UdfTransformationToGasUnitsString, False)
		AddColumn(TransFactorColumnName("Udf", "Oil"), ColumnTypes.Number, gpName, ParentModel.UdfTransformationToLiquidUnitsString, False)
		AddColumn(TransFactorColumnName("Udf", "Water"), ColumnTypes.Number, gpName, ParentModel.UdfTransformationToLiquidUnitsString, False)
		AddColumn(TransFactorColumnName("Udf", "Udf"), ColumnTypes.Number, gpName, "", False)

		' gpName is still "Conversion" here, so the lift-gas and GHG columns are placed in that
		' group.
		AddColumn("Supplies lift-gas from production", ColumnTypes.Check, gpName, "", False)
		AddColumn("Lift-gas supply method", ColumnTypes.ComboBox, gpName, "", False)

		AddColumn("Source of Greenhouse Gases (GHG)", ColumnTypes.Check, gpName, "", False)
		AddColumn("Calculate from composition", ColumnTypes.Check, gpName, "", False)
		AddColumn("GHG from Gas", ColumnTypes.Number, gpName, m_UnitLabel.GhgPerGasVol, False)
		AddColumn("GHG from Oil", ColumnTypes.Number, gpName, m_UnitLabel.GhgPerLiquidVol, False)

		gpName = "Diagram"
		AddColumn("X-coordinate", ColumnTypes.Number, gpName, "", False)
		AddColumn("Y-coordinate", ColumnTypes.Number, gpName, "", False)
		AddColumn("Diagram Left", ColumnTypes.Number, gpName, "", False)
		AddColumn("Diagram Top", ColumnTypes.Number, gpName, "", False)
		AddColumn("Text Color", ColumnTypes.ColorList, gpName, "", False)
		AddColumn("Shape", ColumnTypes.ShapeList, gpName, "", False)
		AddColumn("Fill Color", ColumnTypes.ColorList, gpName, "", False)
		AddColumn("Size", ColumnTypes.Number, gpName, "", False)
		AddColumn("Line to Parent - Color", ColumnTypes.ColorList, gpName, "", False)
		AddColumn("Line to Parent - Width", ColumnTypes.Number, gpName, "", False)
		AddColumn("Line to Step-Parent - Color", ColumnTypes.ColorList, gpName, "", False)
		AddColumn("Line to Step-Parent - Width", ColumnTypes.Number, gpName, "", False)


		' The base columns are added after all the node columns.
		MyBase.CreateTableSpecificColumns()

	End Sub

	''' <summary>
	''' The base handler runs first, then two columns get extra handling. Any exception, including
	''' one raised by the base handler, is passed to ErrorsFromGUI instead of leaving the grid
	''' event.
	''' </summary>
	Protected Overrides Sub dgvEditTable_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
		Try
			MyBase.dgvEditTable_CellValueChanged(sender, e)
			Select Case e.ColumnIndex
				' Restyles a row only when its node is in the Working approval state; other rows
				' keep their style. The row's Tag must hold the NodeProperties set when the row
				' was read.
				Case DGVEditTable.Columns("Enabled").Index
					If DirectCast(DGVEditTable.Rows(e.RowIndex).Tag, NodeProperties).Node.ApprovalStatus = EntityInModel.ApprovalStates.Working Then
						If CBool(DGVEditTable(e.ColumnIndex, e.RowIndex).Value) Then
							'Need to reinstate the default cell appearance for the yet to be edited cells. If I don't do this, when a data row is first
							'loaded, all the cells take on the default view of the disabled node, whether the cell has been editied or not
							DGVEditTable.Rows(e.RowIndex).DefaultCellStyle = Nothing
						Else
							' Unchecking applies the grid's disabled-entity style to the whole row
							' at once.
							DGVEditTable.Rows(e.RowIndex).DefaultCellStyle = DGVEditTable.DisabledEntityCellStyle
						End If
					End If
				Case DGVEditTable.Columns("Pipeline Name").Index
					'For real nodes, the pipeline name is always reread when the cell has been left
					'Can't read it on every value change because if a pipeline has not yet been created, this will keep on asking for
					'a pipeline to be created for every letter or number changed in the name. So just wait for the cell to be exited.
			End Select
		Catch ex As Exception
			ErrorsFromGUI(True, ex, "", Nothing)
		End Try
	End Sub

	''' <summary>
	''' Fills the row's cells from the node's properties, as WriteRowDataToEntity reads them
	''' back, after the base class has set the Tag and its own cells.
	''' </summary>
	Protected Overrides Sub ReadRowDataFromEntity(ByVal xRow As DataGridViewRow, ByVal xEntity As EntityInScenario)
		' Base first, so the Tag and the base cells are in place before the node cells are filled.
		MyBase.ReadRowDataFromEntity(xRow, xEntity)
		With DirectCast(xEntity, NodeProperties)
			xRow.Cells("Scenario").Value = .ParentScenario.ScenarioName
			xRow.Cells("Node Name").Value = .Node.Name
			xRow.Cells("Network").Value = .Node.ParentNetwork.Name
			' A node with no category in a categorisation leaves that cell empty, which the write
			' treats as no category.
			For Each xCat As Categorisation In ParentModel(GetType(Node))
				Dim FoundCat As Category = .Node.GetCategory(xCat)
				If FoundCat IsNot Nothing Then xRow.Cells(xCat.TextForTableEditColumn).Value = FoundCat.Name
			Next
			' Head nodes have no parent, so their parent, step-parent and reversible-flow cells
			' stay empty, and the write skips them for head nodes in the same way.
			If Not .Node.IsHeadNode Then
				xRow.Cells("Parent Node").Value = .Node.ParentNode.Name
				xRow.Cells("Reversible Parent Flow").Value = .ReversibleParentFlow
				If .Node.StepParentNode Is Nothing Then
					xRow.Cells("Step-Parent").Value = ""
				Else
					xRow.Cells("Step-Parent").Value = .Node.StepParentNode.Name
				End If
				xRow.Cells("Reversible Step-Parent Flow").Value = .ReversibleStepParentFlow
			End If
			' Every status other than Disabled shows as checked, so an AncestorDisabled node reads
			' as enabled; the write works out the exact status again from this box and the
			' parent's status.
			xRow.Cells("Enabled").Value = (.Status <> NodeStates.Disabled)
			xRow.Cells("Well-count").Value = ConvertFromFieldToGuiUnitsString(.TotalWellCount, PhysicalQuantityList.ftOther)
			' Shown through the ftOther quantity and written back through OrdinaryNumber, so no
			' unit conversion changes the count.
			xRow.Cells("Max. Active Well Count").Value = ConvertFromFieldToGuiUnitsString(CDbl(.MaxWellCount), PhysicalQuantityList.ftOther)
			xRow.Cells("KeyNode").Value = .Node.KeyNode
			xRow.Cells("Sales Point").Value = .Node.IsSalesPoint
			' ToString gives the member name, which matches one of the two combo items.
			xRow.Cells("Sales Allocation Method").Value = .Node.SalesAllocationMethod.ToString
			If .Node.CategoryForSalesAllocation Is Nothing Then
				xRow.Cells("Sales Allocation Category").Value = ""
			Else
				xRow.Cells("Sales Allocation Category").Value = .Node.CategoryForSalesAllocation.Name
			End If

			xRow.Cells("Uptime Factor").Value = .UptimeFactor
			If .IsIndependentUptime Then
				xRow.Cells("Uptime Calculation").Value = "Uptime = Factor"
			Else
				xRow.Cells("Uptime Calculation").Value = "Parent Uptime x Factor"
			End If
			' Enum names shown here match the combo items built from GetNames in SetupComboBoxes.
			xRow.Cells("Two-Parent Uptime Option").Value = .TwoParentUptimeOption.ToString
			xRow.Cells("Pressure Calculation").Value = .PressureCalcType.ToString
			xRow.Cells("Maximum Pressure Convergence Error").Value = ConvertFromFieldToGuiUnitsString(.MaxPressureResidual, PhysicalQuantityList.ftPressure)
			' With no top pipeline the cell is left empty, and the write still passes that empty
			' text to CreatePipelineFromLongName.
			If .TopPipeline IsNot Nothing Then xRow.Cells("Pipeline Name").Value = .TopPipeline.DatabaseLongName

			xRow.Cells("Pressure Constraint at Manifold").Value = ConvertFromFieldToGuiUnitsString(.ManifoldPressureLimit, PhysicalQuantityList.ftPressure)
			' ConstraintTypeText turns the stored type into the combo text the write parses back.
			xRow.Cells("Manifold Pressure Constraint Type").Value = ConstraintTypeText(.ManifoldPressureConstraintType)
			xRow.Cells("Pressure Constraint at Line-end").Value = ConvertFromFieldToGuiUnitsString(.ThpLimit, PhysicalQuantityList.ftPressure)
			xRow.Cells("Line-end Pressure Constraint Type").Value = ConstraintTypeText(.ThpLimitType)
			xRow.Cells("Report Flow-Pressure Relation").Value = .Node.ReportFlowPressureRelationFlag

			' The choke cells below dereference TopChoke without a check, so the node's TopChoke
			' has to be set before its row is read.
			xRow.Cells("Controllable Pressure Drop").Value = .TopChoke.ControllablePressureDrop
			xRow.Cells("Bhp Constant").Value = ConvertFromFieldToGuiUnitsString(.BhpConstant_Fixed, PhysicalQuantityList.ftPressure)
			xRow.Cells("dBhp/dThp").Value = ConvertFromFieldToGuiUnitsString(.dBhp_dThp_Fixed, PhysicalQuantityList.ftOther)
			xRow.Cells("dBhp/dOil").Value = ConvertFromFieldToGuiUnitsString(.dBhp_dOil_Fixed, PhysicalQuantityList.ftPressurePerLiquidRate)
			xRow.Cells("dBhp/dWater").Value = ConvertFromFieldToGuiUnitsString(.dBhp_dWater_Fixed, PhysicalQuantityList.ftPressurePerLiquidRate)
			xRow.Cells("dBhp/dGas").Value = ConvertFromFieldToGuiUnitsString(.dBhp_dGas_Fixed, PhysicalQuantityList.ftPressurePerGasRate)
			xRow.Cells("Scale rate constraints to pressure").Value = .TopChoke.IsProportionalToPressure
			xRow.Cells("Scaling Reference Pressure").Value = ConvertFromFieldToGuiUnitsString(.TopChoke.ReferencePressure, PhysicalQuantityList.ftPressure)
			xRow.Cells("Scaling Fraction at Zero Pressure").Value = ConvertFromFieldToGuiUnitsString(.TopChoke.FractionAtZeroPressure, PhysicalQuantityList.ftOther)

			' A NaN coordinate means no position has been set, so the cell is left blank.
			If Not Double.IsNaN(.Node.XCoordinate) Then xRow.Cells("X-coordinate").Value = CStr(.Node.XCoordinate)
			If Not Double.IsNaN(.Node.YCoordinate) Then xRow.Cells("Y-coordinate").Value = CStr(.Node.YCoordinate)
			With .Node.PictogramProps
				' Diagram values are shown as stored strings and numbers; the write parses them
				' back with the nullable colour and number helpers.
				xRow.Cells("Diagram Left").Value = .PictureBoxLeft
				xRow.Cells("Diagram Top").Value = .PictureBoxTop
				xRow.Cells("Text Color").Value = .TextColorName
				xRow.Cells("Shape").Value = .ShapeID
				xRow.Cells("Fill Color").Value = .FillColorName
				xRow.Cells("Size").Value = .PictogramSizeAsString
				xRow.Cells("Line to Parent - Color").Value = .ParentLineColourName
				xRow.Cells("Line to Parent - Width").Value = .ParentLineWidthAsString
				xRow.Cells("Line to Step-Parent - Color").Value = .StepParentLineColourName
				xRow.Cells("Line to Step-Parent - Width").Value = .StepParentLineWidthAsString
			End With

			' The rate constraint type is read from TopChoke and written back to
			' TopChoke.ConstraintType.
			xRow.Cells("Type of Rate Constraint").Value = ConstraintTypeText(.TopChoke.ConstraintType)
			If .IsCalendarDayConstraint Then
				xRow.Cells("Applies to Operating or Calendar Day").Value = "Rate per Calendar Day"
			Else
				xRow.Cells("Applies to Operating or Calendar Day").Value = "Rate per Operating Day"
			End If
			' The 0.001 is the inverse of the 1000 the gas rates are written back with.
			xRow.Cells("Oil Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.OilConstraint, PhysicalQuantityList.ftLiquidRate)
			xRow.Cells("Water Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.WaterConstraint, PhysicalQuantityList.ftLiquidRate)
			xRow.Cells("Liquid Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.LiquidConstraint, PhysicalQuantityList.ftLiquidRate)
			' Every gas rate column uses this 0.001 and 1 pair on read and 1000 and 1 on write.
			xRow.Cells("Total Gas Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.TotalGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
			xRow.Cells("Lift Gas Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.LiftGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
			xRow.Cells("Lift Gas Used Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.LiftGasUsedConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
			xRow.Cells("Minimum TGLR").Value = ConvertFromFieldToGuiUnitsString(.TGLRConstraint, PhysicalQuantityList.ftGOR)
			xRow.Cells("Produced Gas Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.ProdGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
			' The Udf rate passes the model's multiplier here and its reciprocal on write: with a
			' multiplier of 2, the read passes 2 and the write passes 0.5.
			xRow.Cells(UdfRateConstraintColumnName).Value = ConvertFromFieldToGuiUnitsString(.UdfConstraint, ParentModel.UdfRatePhysicalQuantity, ParentModel.UdfRateFieldToMetricConversionMultiplier, 1)
			xRow.Cells("Water-cut Constraint").Value = ConvertFromFieldToGuiUnitsString(.WaterCutConstraint, PhysicalQuantityList.ftOther)
			xRow.Cells("TGOR Constraint").Value = ConvertFromFieldToGuiUnitsString(.TGORConstraint, PhysicalQuantityList.ftGOR)
			xRow.Cells("PGOR Constraint").Value = ConvertFromFieldToGuiUnitsString(.PGORConstraint, PhysicalQuantityList.ftGOR)
			xRow.Cells("Injection Water Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.InjectionWaterConstraint, PhysicalQuantityList.ftLiquidRate)
			xRow.Cells("Injection Gas Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.InjectionGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
			xRow.Cells("Power Supplied Constraint").Value = ConvertFromFieldToGuiUnitsString(.PowerSuppliedConstraint, PhysicalQuantityList.ftOther)
			xRow.Cells("Greenhouse Gases Rate Constraint").Value = ConvertFromFieldToGuiUnitsString(.GhgConstraint, PhysicalQuantityList.ftOther)
			xRow.Cells("CO2 Fraction Constraint").Value = ConvertFromFieldToGuiUnitsString(.CO2FractionConstraint, PhysicalQuantityList.ftOther)
			xRow.Cells("H2S Fraction Constraint").Value = ConvertFromFieldToGuiUnitsString(.H2SFractionConstraint, PhysicalQuantityList.ftOther)

			xRow.Cells("Power used base load").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedConstant, PhysicalQuantityList.ftOther)
			' The per-fluid power figures use the inverse liquid and inverse gas quantities here
			' and the ValOfLiqVol and ValOfGasVol quantities on write.
			xRow.Cells("Power used for Oil").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.Oil, PhysicalQuantityList.ftInverseLiquid)
			xRow.Cells("Power used for Water").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.Water, PhysicalQuantityList.ftInverseLiquid)
			xRow.Cells("Power used for Total Gas").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.TotalGas, PhysicalQuantityList.ftInverseGas)
			xRow.Cells("Power used for Lift Gas").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.LiftGas, PhysicalQuantityList.ftInverseGas)
			xRow.Cells("Power used for Injection Water").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.InjectionWater, PhysicalQuantityList.ftInverseLiquid)
			xRow.Cells("Power used for Injection Gas").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.InjectionGas, PhysicalQuantityList.ftInverseGas)

			' Inside this With the leading dot means TopChoke, so NodeProperties members further
			' down are reached through DirectCast(xEntity, NodeProperties).
			With .TopChoke
				xRow.Cells("Abandonment Oil Rate").Value = ConvertFromFieldToGuiUnitsString(.AbandonmentOilRate, PhysicalQuantityList.ftLiquidRate)
				xRow.Cells("Abandonment Gas Rate").Value = ConvertFromFieldToGuiUnitsString(.AbandonmentGasRate, PhysicalQuantityList.ftGasRate, 0.001, 1)
				xRow.Cells("Abandonment Water-cut").Value = ConvertFromFieldToGuiUnitsString(.AbandonmentWaterCut, PhysicalQuantityList.ftOther)
				xRow.Cells("Abandonment PGOR").Value = ConvertFromFieldToGuiUnitsString(.AbandonmentPGOR, PhysicalQuantityList.ftGOR)
				If .FractionToStepParent = Choke.FractionToStepParentOptions.Fixed Then
					' Fixed mode shows the share sent to the step-parent, the complement of the
					' stored carry-through factor.
					xRow.Cells("Step-Parent Calculation").Value = "Fixed Fractions"
					' An OilCarryThroughFactor of 0.8 shows as 0.2; entering 0.25 later stores
					' 0.75 through the write's 1.0 minus the cell value.
					xRow.Cells("OilToStepParent Fraction/Value").Value = ConvertFromFieldToGuiUnitsString(1.0# - .OilCarryThroughFactor, PhysicalQuantityList.ftOther)
					xRow.Cells("WaterToStepParent Fraction/Value").Value = ConvertFromFieldToGuiUnitsString(1.0# - .WaterCarryThroughFactor, PhysicalQuantityList.ftOther)
					xRow.Cells("GasToStepParent Fraction/Value").Value = ConvertFromFieldToGuiUnitsString(1.0# - .GasCarryThroughFactor, PhysicalQuantityList.ftOther)
					xRow.Cells(UdfFractionToStepParentColumnName).Value = ConvertFromFieldToGuiUnitsString(1.0# - .UdfCarryThroughFactor, PhysicalQuantityList.ftOther)
				Else
					' Only VariableFractions is tested by name; any other non-fixed option shows
					' as "Single Variable Fraction".
					If .FractionToStepParent = Choke.FractionToStepParentOptions.VariableFractions Then
						xRow.Cells("Step-Parent Calculation").Value = "Variable Fractions"
					Else
						xRow.Cells("Step-Parent Calculation").Value = "Single Variable Fraction"
					End If
					' In variable modes the cells show the values kept on NodeProperties rather
					' than the choke's carry-through factors, and the Udf share cell stays empty.
					xRow.Cells("OilToStepParent Fraction/Value").Value = ConvertFromFieldToGuiUnitsString(DirectCast(xEntity, NodeProperties).ValueOfOilToStepParent, PhysicalQuantityList.ftInverseLiquid)
					xRow.Cells("WaterToStepParent Fraction/Value").Value = ConvertFromFieldToGuiUnitsString(DirectCast(xEntity, NodeProperties).ValueOfWaterToStepParent, PhysicalQuantityList.ftInverseLiquid)
					xRow.Cells("GasToStepParent Fraction/Value").Value = ConvertFromFieldToGuiUnitsString(DirectCast(xEntity, NodeProperties).ValueOfGasToStepParent, PhysicalQuantityList.ftInverseGas)
				End If
			End With

			' As in the node form, objective values are shown only for sales points, the only
			' nodes they are written back for.
			If .Node.IsSalesPoint Then
				' Rows that are not sales points keep these cells empty.
				xRow.Cells("Oil Value").Value = ConvertFromFieldToGuiUnitsString(.OilValue, PhysicalQuantityList.ftInverseLiquid)
				xRow.Cells("Gas Production Value").Value = ConvertFromFieldToGuiUnitsString(.GasValue, PhysicalQuantityList.ftInverseGas)
				xRow.Cells("Water Production Value").Value = ConvertFromFieldToGuiUnitsString(.WaterValue, PhysicalQuantityList.ftInverseLiquid)
				xRow.Cells(UdfObjectiveValueColumnName).Value = ConvertFromFieldToGuiUnitsString(.UdfValue, ParentModel.UdfInverseRatePhysicalQuantity)
				xRow.Cells("Power Cost").Value = ConvertFromFieldToGuiUnitsString(.PowerCost, PhysicalQuantityList.ftOther)
				xRow.Cells("Greenhose Gas Cost").Value = ConvertFromFieldToGuiUnitsString(.GhgCost, PhysicalQuantityList.ftOther)
			End If

			' The supply method combo is always filled, even when the node does not supply lift
			' gas.
			xRow.Cells("Supplies lift-gas from production").Value = .IsLiftGasSupply
			If .IsLiftGasCompressor Then
				xRow.Cells("Lift-gas supply method").Value = "Lift-gas compressor"
			Else
				xRow.Cells("Lift-gas supply method").Value = "High-pressure wells"
			End If

			xRow.Cells("Generates power").Value = .IsPowerGenerator
			' Fuel figures are shown for every node, but the write stores them only when Generates
			' power is checked; fuel gas uses the same 0.001 multiplier as the gas rates.
			xRow.Cells("Fuel gas consumption").Value = ConvertFromFieldToGuiUnitsString(.FuelGas_Per_kW, PhysicalQuantityList.ftGasRate, 0.001, 1)
			xRow.Cells("Fuel oil consumption").Value = ConvertFromFieldToGuiUnitsString(.FuelOil_Per_kW, PhysicalQuantityList.ftLiquidRate)

			xRow.Cells("Source of Greenhouse Gases (GHG)").Value = .IsGhgSource
			xRow.Cells("Calculate from composition").Value = .CalculateGhgFromCompositionFlag
			' GHG per oil and per gas volume use the inverse liquid and inverse gas quantities;
			' the write uses ValOfLiqVol and ValOfGasVol.
			xRow.Cells("GHG from Oil").Value = ConvertFromFieldToGuiUnitsString(.CO2_Per_Stb, PhysicalQuantityList.ftInverseLiquid)
			xRow.Cells("GHG from Gas").Value = ConvertFromFieldToGuiUnitsString(.CO2_Per_Kscf, PhysicalQuantityList.ftInverseGas)

			' Each conversion is the inverse of the one it is written back with.
			xRow.Cells("Apply Fluid Conversion").Value = .UseTransformationFactors
			' The V/V factors are shown as stored, and the write reads them back with plain CDbl.
			xRow.Cells("Gas to Gas").Value = .GasToGasTransFactor
			' Gas to liquid factors pass 1000 and 1000 here and 0.001 and 0.001 on write.
			xRow.Cells("Gas to Oil").Value = ConvertFromFieldToGuiUnitsString(.GasToOilTransFactor, PhysicalQuantityList.ftCGR, 1000, 1000)
			xRow.Cells("Gas to Water").Value = ConvertFromFieldToGuiUnitsString(.GasToWaterTransFactor, PhysicalQuantityList.ftCGR, 1000, 1000)
			' Gas to Udf uses the model's gas weight multiplier here and its reciprocal on write.
			xRow.Cells(TransFactorColumnName("Gas", "Udf")).Value = ConvertFromFieldToGuiUnitsString(.GasToUdfTransFactor, ParentModel.UdfGasWeightPhysicalQuantity, ParentModel.UdfGasWeightFieldToMetricConversionMultiplier, 1)
			xRow.Cells("Oil to Gas").Value = ConvertFromFieldToGuiUnitsString(.OilToGasTransFactor, PhysicalQuantityList.ftGOR)
			xRow.Cells("Oil to Oil").Value = .OilToOilTransFactor
			xRow.Cells("Oil to Water").Value = .OilToWaterTransFactor
			' Oil and water to Udf pass no extra multipliers here or on write.
			xRow.Cells(TransFactorColumnName("Oil", "Udf")).Value = ConvertFromFieldToGuiUnitsString(.OilToUdfTransFactor, ParentModel.UdfLiquidWeightPhysicalQuantity)
			xRow.Cells("Water to Gas").Value = ConvertFromFieldToGuiUnitsString(.WaterToGasTransFactor, PhysicalQuantityList.ftGOR)
			xRow.Cells("Water to Oil").Value = .WaterToOilTransFactor
			xRow.Cells("Water to Water").Value = .WaterToWaterTransFactor
			xRow.Cells(TransFactorColumnName("Water", "Udf")).Value = ConvertFromFieldToGuiUnitsString(.WaterToUdfTransFactor, ParentModel.UdfLiquidWeightPhysicalQuantity)
			xRow.Cells(TransFactorColumnName("Udf", "Gas")).Value = ConvertFromFieldToGuiUnitsString(.UdfToGasTransFactor, ParentModel.UdfTransformationToGasPhysicalQuantity)
			' Udf to liquid factors use the model's multiplier here and its reciprocal on write;
			' Udf to gas passes none.
			xRow.Cells(TransFactorColumnName("Udf", "Oil")).Value = ConvertFromFieldToGuiUnitsString(.UdfToOilTransFactor, ParentModel.UdfTransformationToLiquidPhysicalQuantity, ParentModel.UdfTransformationToLiquidFieldToMetricConversionMultiplier, 1)
			xRow.Cells(TransFactorColumnName("Udf", "Water")).Value = ConvertFromFieldToGuiUnitsString(.UdfToWaterTransFactor, ParentModel.UdfTransformationToLiquidPhysicalQuantity, ParentModel.UdfTransformationToLiquidFieldToMetricConversionMultiplier, 1)
			xRow.Cells(TransFactorColumnName("Udf", "Udf")).Value = .UdfToUdfTransFactor
		End With
	End Sub

	''' <summary>
	''' The combo text for a constraint type, as the write back parses it.
	''' </summary>
	Private Shared Function ConstraintTypeText(ByVal ConstraintType As Constraint.ConstraintTypes) As String
		' MoreThanOrEquals gives "Minimum", Equality gives "Equals", and every other type,
		' including LessThanOrEquals, gives "Maximum", so the three types the write can produce
		' return to the same text.
		Select Case ConstraintType
			Case Constraint.ConstraintTypes.MoreThanOrEquals : Return "Minimum"
			Case Constraint.ConstraintTypes.Equality : Return "Equals"
			Case Else : Return "Maximum"
		End Select
	End Function

	''' <summary>
	''' Copies one row back onto the NodeProperties in its Tag, in the same groups as the read. An
	''' unknown constraint text throws ApplicationException and an unknown enum name makes
	''' Enum.Parse throw, leaving the fields before it already written. A missing parent node shows
	''' a message and returns early.
	''' </summary>
	Protected Overrides Sub WriteRowDataToEntity(ByVal xRow As DataGridViewRow)
		' Base first, then the Tag is cast back to the NodeProperties the read filled the row
		' from.
		MyBase.WriteRowDataToEntity(xRow)
		Dim xNodeProps As NodeProperties = CType(xRow.Tag, NodeProperties)
		With xNodeProps
			For Each xCat As Categorisation In ParentModel(GetType(Node))
				Dim aCategoryCell As String = CStr(xRow.Cells(xCat.TextForTableEditColumn).Value)
				' A blank or unknown name finds no category, which clears the node's category in
				' that categorisation instead of keeping the old one.
				Dim aCategory As Category = xCat.CategoryFoundFromName(aCategoryCell)
				If aCategory IsNot Nothing Then
					.Node.SetCategory(aCategory)
				Else
					.Node.SetCategoryToNothing(xCat)
				End If
			Next

			' Head nodes skip all parent handling, matching the read, which left these cells
			' empty.
			If Not .Node.IsHeadNode Then
				' The lookup runs only when the name differs from the current parent, so an
				' unchanged parent is never assigned again.
				If (.Node.ParentNode.Name = CStr(xRow.Cells("Parent Node").Value)) = False Then
					Dim newParent As Node = ParentModel.NodeFoundFromName(CStr(xRow.Cells("Parent Node").Value), False, False)
					' Returns after the message with the base write and the categories already
					' applied; nothing after this point is written for the row.
					If newParent Is Nothing Then
						EvvezoMsgBox("Error - parent node not found", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
						Exit Sub
					End If
					.Node.ParentNode = newParent
				End If
				.ReversibleParentFlow = CType(xRow.Cells("Reversible Parent Flow").Value, Boolean)
				Dim NewStepParentName As String = CType(xRow.Cells("Step-Parent").Value, String)
				' In VB a Nothing string compares equal to "", so an empty cell clears the
				' step-parent just as the blank item does.
				If NewStepParentName = "" Then
					.Node.StepParentNode = Nothing
				Else
					.Node.StepParentNode = ParentModel.NodeFoundFromName(NewStepParentName, False, True)
				End If

				.ReversibleStepParentFlow = CType(xRow.Cells("Reversible Step-Parent Flow").Value, Boolean)
			End If

			' Unchecked always gives Disabled. Checked gives Enabled for a head node. For a
			' non-head node it gives Enabled when the parent's status is ordered above
			' NodeStates.Disabled, and AncestorDisabled otherwise.
			If CBool(xRow.Cells("Enabled").Value) Then
				If .Node.IsHeadNode Then
					.Status = NodeStates.Enabled
				Else
					If .ParentNodeProperties.Status > NodeStates.Disabled Then
						.Status = NodeStates.Enabled
					Else
						.Status = NodeStates.AncestorDisabled
					End If
				End If
			Else
				.Status = NodeStates.Disabled
			End If

			.MaxWellCount = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Max. Active Well Count").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
			.Node.KeyNode = CBool(xRow.Cells("KeyNode").Value)
			' Set here, before the objective values, because the sales-point check further down
			' reads this new value rather than the stored one.
			.Node.IsSalesPoint = CBool(xRow.Cells("Sales Point").Value)

			' Enum.Parse throws on a text that is not a member name of
			' Node.SalesAllocationMethods.
			.Node.SalesAllocationMethod = CType([Enum].Parse(GetType(Node.SalesAllocationMethods), CStr(xRow.Cells("Sales Allocation Method").Value)), Node.SalesAllocationMethods)
			Dim xCategory As String = CStr(xRow.Cells("Sales Allocation Category").Value)
			' Blank or whitespace clears the sales category; other text is looked up on the node's
			' model.
			If Not String.IsNullOrWhiteSpace(xCategory) Then
				.Node.CategoryForSalesAllocation = .Node.ParentModel.CategoryFoundFromName(xCategory, False)
			Else
				.Node.CategoryForSalesAllocation = Nothing
			End If

			' Same TextToNumericVar pattern as the coordinates, with 1.0 and Double.NaN as the
			' last two arguments.
			.UptimeFactor = TextToNumericVar(CStr(xRow.Cells("Uptime Factor").Value), 1.0#, Double.NaN)
			If CStr(xRow.Cells("Uptime Calculation").Value) = "Uptime = Factor" Then
				.IsIndependentUptime = True
			Else
				.IsIndependentUptime = False
			End If

			.TwoParentUptimeOption = DirectCast([Enum].Parse(GetType(NodeProperties.TwoParentUptimeOptions), CStr(xRow.Cells("Two-Parent Uptime Option").Value)), NodeProperties.TwoParentUptimeOptions)

			' Both enum combos are filled from GetNames, so Parse only fails if a cell holds text
			' outside those names.
			.PressureCalcType = DirectCast([Enum].Parse(GetType(NodeProperties.PressureCalcTypes), CStr(xRow.Cells("Pressure Calculation").Value)), NodeProperties.PressureCalcTypes)

			.MaxPressureResidual = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Maximum Pressure Convergence Error").Value), PhysicalQuantityList.Pressure, 1, 1)
			' The pipeline is set from the cell's long name on every write, the same
			' DatabaseLongName text the read shows.
			.CreatePipelineFromLongName(CStr(xRow.Cells("Pipeline Name").Value))

			.ManifoldPressureLimit = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Pressure Constraint at Manifold").Value), PhysicalQuantityList.Pressure, 1, 1)
			Dim ManifoldPressureConstraintType As String = CStr(xRow.Cells("Manifold Pressure Constraint Type").Value)
			' The reverse of ConstraintTypeText; the exception message includes the unexpected
			' text.
			Select Case ManifoldPressureConstraintType
				Case "Minimum" : .ManifoldPressureConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
				Case "Equals" : .ManifoldPressureConstraintType = Constraint.ConstraintTypes.Equality
				Case "Maximum" : .ManifoldPressureConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
				Case Else
					Throw New ApplicationException("Unexpected pressure constraint type - '" & CStr(xRow.Cells("Manifold Pressure Constraint Type").Value) & "'")
			End Select
			.ThpLimit = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Pressure Constraint at Line-end").Value), PhysicalQuantityList.Pressure, 1, 1)
			Dim LineEndPressureConstraintType As String = CStr(xRow.Cells("Line-end Pressure Constraint Type").Value)
			' Same mapping for the line-end pressure limit, stored in ThpLimitType.
			Select Case LineEndPressureConstraintType
				Case "Minimum" : .ThpLimitType = Constraint.ConstraintTypes.MoreThanOrEquals
				Case "Equals" : .ThpLimitType = Constraint.ConstraintTypes.Equality
				Case "Maximum" : .ThpLimitType = Constraint.ConstraintTypes.LessThanOrEquals
				Case Else
					Throw New ApplicationException("Unexpected pressure constraint type - '" & CStr(xRow.Cells("Line-end Pressure Constraint Type").Value) & "'")
			End Select

			.Node.ReportFlowPressureRelationFlag = CBool(xRow.Cells("Report Flow-Pressure Relation").Value)

			' The choke flags and scaling values below go to TopChoke, matching where the read
			' took them from.
			.TopChoke.ControllablePressureDrop = CBool(xRow.Cells("Controllable Pressure Drop").Value)
			.BhpConstant_Fixed = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Bhp Constant").Value), PhysicalQuantityList.Pressure, 1, 1)
			.dBhp_dThp_Fixed = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("dBhp/dThp").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
			.dBhp_dOil_Fixed = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("dBhp/dOil").Value), PhysicalQuantityList.PressurePerLiquidRate, 1, 1)
			.dBhp_dWater_Fixed = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("dBhp/dWater").Value), PhysicalQuantityList.PressurePerLiquidRate, 1, 1)
			.dBhp_dGas_Fixed = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("dBhp/dGas").Value), PhysicalQuantityList.PressurePerGasRate, 1, 1)

			'Added 7.2.43
			.TopChoke.IsProportionalToPressure = CBool(xRow.Cells("Scale rate constraints to pressure").Value)
			.TopChoke.ReferencePressure = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Scaling Reference Pressure").Value), PhysicalQuantityList.Pressure, 1, 1)
			.TopChoke.FractionAtZeroPressure = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Scaling Fraction at Zero Pressure").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)

			' Double.NaN is passed as the last argument, the same value the read takes to mean
			' that no position has been set.
			.Node.XCoordinate = TextToNumericVar(CStr(xRow.Cells("X-coordinate").Value), 1.0#, Double.NaN)
			.Node.YCoordinate = TextToNumericVar(CStr(xRow.Cells("Y-coordinate").Value), 1.0#, Double.NaN)

			'Diagram
			With .Node.PictogramProps
				' Left and top are converted with CSng and handed to UpdateCoordinates together;
				' colours and sizes go through the nullable helpers, the counterparts of the names
				' and strings the read shows.
				.UpdateCoordinates(CSng(xRow.Cells("Diagram Left").Value), CSng(xRow.Cells("Diagram Top").Value), True)
				.textColor = GetNullableColorFromString(CStr(xRow.Cells("Text Color").Value))
				.ShapeID = CStr(xRow.Cells("Shape").Value)
				.FillColor = GetNullableColorFromString(CStr(xRow.Cells("Fill Color").Value))
				.PictogramSize = GetNullableDoubleFromString(CStr(xRow.Cells("Size").Value))
				.ParentLineColour = GetNullableColorFromString(CStr(xRow.Cells("Line to Parent - Color").Value))
				.ParentLineWidth = GetNullableDoubleFromString(CStr(xRow.Cells("Line to Parent - Width").Value))
				.StepParentLineColour = GetNullableColorFromString(CStr(xRow.Cells("Line to Step-Parent - Color").Value))
				.StepParentLineWidth = GetNullableDoubleFromString(CStr(xRow.Cells("Line to Step-Parent - Width").Value))
			End With

			' Same three texts as the pressure constraints, stored on TopChoke.
			Select Case CStr(xRow.Cells("Type of Rate Constraint").Value)
				Case "Minimum" : .TopChoke.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
				Case "Equals" : .TopChoke.ConstraintType = Constraint.ConstraintTypes.Equality
				Case "Maximum" : .TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
				Case Else
					Throw New ApplicationException("Unexpected rate constraint type - '" & CStr(xRow.Cells("Type of Rate Constraint").Value) & "'")
			End Select

			' Only the calendar-day text sets the flag; anything else clears it.
			If CStr(xRow.Cells("Applies to Operating or Calendar Day").Value) = "Rate per Calendar Day" Then
				.IsCalendarDayConstraint = True
			Else
				.IsCalendarDayConstraint = False
			End If
			.OilConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Oil Rate Constraint").Value), PhysicalQuantityList.LiquidRate, 1, 1)
			.WaterConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Water Rate Constraint").Value), PhysicalQuantityList.LiquidRate, 1, 1)
			.LiquidConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Liquid Rate Constraint").Value), PhysicalQuantityList.LiquidRate, 1, 1)
			' Gas rates pass 1000 here against 0.001 on read; liquid rates pass 1 on both sides.
			.TotalGasConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Total Gas Rate Constraint").Value), PhysicalQuantityList.GasRate, 1000, 1)
			.LiftGasConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Lift Gas Rate Constraint").Value), PhysicalQuantityList.GasRate, 1000, 1)
			.LiftGasUsedConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Lift Gas Used Rate Constraint").Value), PhysicalQuantityList.GasRate, 1000, 1)
			.TGLRConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Minimum TGLR").Value), PhysicalQuantityList.GasToLiquidRatio, 1, 1)
			.ProdGasConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Produced Gas Rate Constraint").Value), PhysicalQuantityList.GasRate, 1000, 1)
			' The reciprocal of the multiplier the read used, so with a multiplier of 2 this
			' passes 0.5.
			.UdfConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells(UdfRateConstraintColumnName).Value), ParentModel.UdfRatePhysicalQuantity, 1 / ParentModel.UdfRateFieldToMetricConversionMultiplier, 1)
			.WaterCutConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Water-cut Constraint").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
			.TGORConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("TGOR Constraint").Value), PhysicalQuantityList.GasToLiquidRatio, 1, 1)
			.PGORConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("PGOR Constraint").Value), PhysicalQuantityList.GasToLiquidRatio, 1, 1)
			.InjectionWaterConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Injection Water Rate Constraint").Value), PhysicalQuantityList.LiquidRate, 1, 1)
			.InjectionGasConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Injection Gas Rate Constraint").Value), PhysicalQuantityList.GasRate, 1000, 1)
			.PowerSuppliedConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power Supplied Constraint").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
			.GhgConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Greenhouse Gases Rate Constraint").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
			.CO2FractionConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("CO2 Fraction Constraint").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
			.H2SFractionConstraint = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("H2S Fraction Constraint").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)

			'Power used
			.PowerUsedConstant = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power used base load").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
			' Per-fluid power values go back through the value-per-volume quantities.
			.PowerUsedPerFluid.Oil = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power used for Oil").Value), PhysicalQuantityList.ValOfLiqVol, 1, 1)
			.PowerUsedPerFluid.Water = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power used for Water").Value), PhysicalQuantityList.ValOfLiqVol, 1, 1)
			.PowerUsedPerFluid.TotalGas = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power used for Total Gas").Value), PhysicalQuantityList.ValOfGasVol, 1, 1)
			.PowerUsedPerFluid.LiftGas = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power used for Lift Gas").Value), PhysicalQuantityList.ValOfGasVol, 1, 1)
			.PowerUsedPerFluid.InjectionWater = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power used for Injection Water").Value), PhysicalQuantityList.ValOfLiqVol, 1, 1)
			.PowerUsedPerFluid.InjectionGas = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power used for Injection Gas").Value), PhysicalQuantityList.ValOfGasVol, 1, 1)

			'TopChoke settings 
			With .TopChoke
				.AbandonmentOilRate = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Abandonment Oil Rate").Value), PhysicalQuantityList.LiquidRate, 1, 1)
				.AbandonmentGasRate = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Abandonment Gas Rate").Value), PhysicalQuantityList.GasRate, 1000, 1)
				.AbandonmentWaterCut = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Abandonment Water-cut").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
				.AbandonmentPGOR = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Abandonment PGOR").Value), PhysicalQuantityList.GasToLiquidRatio, 1, 1)
				' Fixed mode stores each share's complement with ftCDbl and no unit conversion: an
				' oil cell of 0.25 gives an OilCarryThroughFactor of 0.75.
				If CStr(xRow.Cells("Step-Parent Calculation").Value) = "Fixed Fractions" Then
					.FractionToStepParent = Choke.FractionToStepParentOptions.Fixed
					.OilCarryThroughFactor = 1.0# - ftCDbl(xRow.Cells("OilToStepParent Fraction/Value").Value)
					.WaterCarryThroughFactor = 1.0# - ftCDbl(xRow.Cells("WaterToStepParent Fraction/Value").Value)
					.GasCarryThroughFactor = 1.0# - ftCDbl(xRow.Cells("GasToStepParent Fraction/Value").Value)
					.UdfCarryThroughFactor = 1.0# - ftCDbl(xRow.Cells(UdfFractionToStepParentColumnName).Value)
				Else
					'In this case, it's either "Variable Fractions" or "Single Variable Fraction"
					If CStr(xRow.Cells("Step-Parent Calculation").Value) = "Variable Fractions" Then
						.FractionToStepParent = Choke.FractionToStepParentOptions.VariableFractions
					Else
						.FractionToStepParent = Choke.FractionToStepParentOptions.SingleVariableFraction
					End If
					' xNodeProps is named here because inside With .TopChoke the leading dot
					' refers to the choke; the Udf share is not written in these modes.
					xNodeProps.ValueOfOilToStepParent = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("OilToStepParent Fraction/Value").Value), PhysicalQuantityList.ValOfLiqVol, 1, 1)
					xNodeProps.ValueOfWaterToStepParent = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("WaterToStepParent Fraction/Value").Value), PhysicalQuantityList.ValOfLiqVol, 1, 1)
					xNodeProps.ValueOfGasToStepParent = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("GasToStepParent Fraction/Value").Value), PhysicalQuantityList.ValOfGasVol, 1, 1)
				End If

			End With

			' Uses the IsSalesPoint value assigned from this row above; rows that are not sales
			' points keep their previous objective values.
			If .Node.IsSalesPoint Then
				.OilValue = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Oil Value").Value), PhysicalQuantityList.ValOfLiqVol, 1, 1)
				.GasValue = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Gas Production Value").Value), PhysicalQuantityList.ValOfGasVol, 1, 1)
				.WaterValue = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Water Production Value").Value), PhysicalQuantityList.ValOfLiqVol, 1, 1)
				.UdfValue = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells(UdfObjectiveValueColumnName).Value), ParentModel.UdfInverseRatePhysicalQuantity, 1, 1)
				.PowerCost = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Power Cost").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
				.GhgCost = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Greenhose Gas Cost").Value), PhysicalQuantityList.OrdinaryNumber, 1, 1)
			End If

			'Lift-gas supply
			.IsLiftGasSupply = CBool(xRow.Cells("Supplies lift-gas from production").Value)
			' Only the compressor text sets IsLiftGasCompressor.
			If CStr(xRow.Cells("Lift-gas supply method").Value) = "Lift-gas compressor" Then
				.IsLiftGasCompressor = True
			Else
				.IsLiftGasCompressor = False
			End If

			'Power
			.IsPowerGenerator = CBool(xRow.Cells("Generates power").Value)
			' Fuel figures are written only for generators, so unchecking Generates power keeps
			' the old fuel values.
			If .IsPowerGenerator Then
				.FuelGas_Per_kW = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Fuel gas consumption").Value), PhysicalQuantityList.GasRate, 1000, 1)
				.FuelOil_Per_kW = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Fuel oil consumption").Value), PhysicalQuantityList.LiquidRate, 1, 1)
			End If

			'GHG
			.IsGhgSource = CBool(xRow.Cells("Source of Greenhouse Gases (GHG)").Value)
			.CalculateGhgFromCompositionFlag = CBool(xRow.Cells("Calculate from composition").Value)
			' GHG factors are written whether or not the node is a GHG source or calculates from
			' composition.
			.CO2_Per_Stb = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("GHG from Oil").Value), PhysicalQuantityList.ValOfLiqVol, 1, 1)
			.CO2_Per_Kscf = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("GHG from Gas").Value), PhysicalQuantityList.ValOfGasVol, 1, 1)

			'Fluid transformations
			.UseTransformationFactors = CBool(xRow.Cells("Apply Fluid Conversion").Value)
			' V/V factors go back through plain CDbl without unit conversion, matching the raw
			' values the read showed.
			.GasToGasTransFactor = CDbl(xRow.Cells("Gas to Gas").Value)
			' 0.001 and 0.001 here against 1000 and 1000 on read.
			.GasToOilTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Gas to Oil").Value), PhysicalQuantityList.LiquidToGasRatio, 0.001, 0.001)
			.GasToWaterTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Gas to Water").Value), PhysicalQuantityList.LiquidToGasRatio, 0.001, 0.001)
			' Reciprocal of the gas weight multiplier the read passed.
			.GasToUdfTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells(TransFactorColumnName("Gas", "Udf")).Value), ParentModel.UdfGasWeightPhysicalQuantity, 1 / ParentModel.UdfGasWeightFieldToMetricConversionMultiplier, 1)
			.OilToGasTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Oil to Gas").Value), PhysicalQuantityList.GasToLiquidRatio, 1, 1)
			.OilToOilTransFactor = CDbl(xRow.Cells("Oil to Oil").Value)
			.OilToWaterTransFactor = CDbl(xRow.Cells("Oil to Water").Value)
			.OilToUdfTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells(TransFactorColumnName("Oil", "Udf")).Value), ParentModel.UdfLiquidWeightPhysicalQuantity, 1, 1)
			.WaterToGasTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells("Water to Gas").Value), PhysicalQuantityList.GasToLiquidRatio, 1, 1)
			.WaterToOilTransFactor = CDbl(xRow.Cells("Water to Oil").Value)
			.WaterToWaterTransFactor = CDbl(xRow.Cells("Water to Water").Value)
			.WaterToUdfTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells(TransFactorColumnName("Water", "Udf")).Value), ParentModel.UdfLiquidWeightPhysicalQuantity, 1, 1)
			.UdfToGasTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells(TransFactorColumnName("Udf", "Gas")).Value), ParentModel.UdfTransformationToGasPhysicalQuantity, 1, 1)
			' Udf to liquid factors take the reciprocal of the multiplier the read passed; Udf to
			' gas and Udf to Udf pass none.
			.UdfToOilTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells(TransFactorColumnName("Udf", "Oil")).Value), ParentModel.UdfTransformationToLiquidPhysicalQuantity, 1 / ParentModel.UdfTransformationToLiquidFieldToMetricConversionMultiplier, 1)
			.UdfToWaterTransFactor = ConvertFromGuiStringToFieldUnits(CStr(xRow.Cells(TransFactorColumnName("Udf", "Water")).Value), ParentModel.UdfTransformationToLiquidPhysicalQuantity, 1 / ParentModel.UdfTransformationToLiquidFieldToMetricConversionMultiplier, 1)
			.UdfToUdfTransFactor = CDbl(xRow.Cells(TransFactorColumnName("Udf", "Udf")).Value)

		End With
	End Sub
End Class
