' Shows and edits a node's four-by-four table of transformation factors between gas, oil, water
' and the model's Udf phase, where each column is the phase converted to and each row the phase
' converted from. SetupGridConversion labels the grid and rebuilds its four rows.
' ReadTransformationFactorsFromDataNode then fills every cell from the node's scenario data.
' UpdateDataNodeFromGridCell writes one edited cell back. Because setup clears the rows, it must
' run before reading, and reading must be repeated after any later setup. Unit quantities and
' multipliers for the Udf cells come from the parent model reached through GUINode.
Partial Class EditNodeForm
    Inherits EditRunEntityForm

    Public WithEvents AbandonmentGasRateTextBox As TextBox
    Public WithEvents AbandonmentOilRateTextBox As TextBox
    Public WithEvents AbandonmentGasRateUnitsLabel As Label
    Public WithEvents AbandonmentOilRateUnitsLabel As Label
    Public WithEvents AbandonmentGasRateLabel As Label
    Public WithEvents AbandonmentOilRateLabel As Label

    Public WithEvents AbandonmentGorTextBox As TextBox
    Public WithEvents AbandonmentWaterCutTextBox As TextBox
    Public WithEvents AbandonmentGorUnitsLabel As Label
    Public WithEvents units6 As Label
    Public WithEvents AbandonmentGORLabel As Label
    Public WithEvents AbandonmentCutLabel As Label
    Public WithEvents GasLiftTargetTGLRbox As TextBox
    Public WithEvents GasLiftTargetTGLRUnitsLabel As Label
    Public WithEvents GasLiftTargetTGLRLabel As Label

#Region "TransformationFactors"
    ''' <summary>
    ''' Picks the factor by column (target phase) then row (source phase) and writes only that one
    ''' property of xDataNode; any index outside 0 to 3 leaves the node unchanged. Each conversion
    ''' uses the same quantity as the read method, but with the reciprocal multiplier, so saving a
    ''' value that was read and not edited should give back the stored field value.
    ''' </summary>
    Private Sub UpdateDataNodeFromGridCell(ByRef xDataNode As NodeProperties,
    DataGrid As EvvezoDataGridView,
    ColIdx As Integer,
    RowIdx As Integer)

        Select Case ColIdx
            Case 0
                Select Case RowIdx
                    ' Same-phase and oil/water-to-oil/water cells are stored as typed, with no
                    ' unit conversion, mirroring how the read method shows them.
                    Case 0 : xDataNode.GasToGasTransFactor = DataGrid(ColIdx, RowIdx).Value
                    Case 1 : xDataNode.OilToGasTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, PhysicalQuantityList.ftGOR, 1, 1)
                    Case 2 : xDataNode.WaterToGasTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, PhysicalQuantityList.ftGOR, 1, 1)
                    Case 3 : xDataNode.UdfToGasTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, GUINode.ParentModel.UdfTransformationToGasPhysicalQuantity, 1, 1)
                End Select
            Case 1
                Select Case RowIdx
                    ' The 1/1000 here undoes the 1000 applied when this cell is shown, for both
                    ' gas-to-oil and gas-to-water.
                    Case 0 : xDataNode.GasToOilTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, PhysicalQuantityList.ftCGR, 1 / 1000, 1)
                    Case 1 : xDataNode.OilToOilTransFactor = DataGrid(ColIdx, RowIdx).Value
                    Case 2 : xDataNode.WaterToOilTransFactor = DataGrid(ColIdx, RowIdx).Value
                    ' Dividing by the model's multiplier requires it to be nonzero; the same holds
                    ' for the Udf gas weight multiplier in the gas-to-Udf cell.
                    Case 3 : xDataNode.UdfToOilTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, GUINode.ParentModel.UdfTransformationToLiquidPhysicalQuantity, 1 / GUINode.ParentModel.UdfTransformationToLiquidFieldToMetricConversionMultiplier, 1)
                End Select
            Case 2
                Select Case RowIdx
                    Case 0 : xDataNode.GasToWaterTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, PhysicalQuantityList.ftCGR, 1 / 1000, 1)
                    Case 1 : xDataNode.OilToWaterTransFactor = DataGrid(ColIdx, RowIdx).Value
                    Case 2 : xDataNode.WaterToWaterTransFactor = DataGrid(ColIdx, RowIdx).Value
                    Case 3 : xDataNode.UdfToWaterTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, GUINode.ParentModel.UdfTransformationToLiquidPhysicalQuantity, 1 / GUINode.ParentModel.UdfTransformationToLiquidFieldToMetricConversionMultiplier, 1)
                End Select
            Case 3
                Select Case RowIdx
                    Case 0 : xDataNode.GasToUdfTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, GUINode.ParentModel.UdfGasWeightPhysicalQuantity, 1 / GUINode.ParentModel.UdfGasWeightFieldToMetricConversionMultiplier, 1)
                    Case 1 : xDataNode.OilToUdfTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, GUINode.ParentModel.UdfLiquidWeightPhysicalQuantity, 1, 1)
                    Case 2 : xDataNode.WaterToUdfTransFactor = ConvertFromGuiStringToFieldUnits(DataGrid(ColIdx, RowIdx).Value, GUINode.ParentModel.UdfLiquidWeightPhysicalQuantity, 1, 1)
                    Case 3 : xDataNode.UdfToUdfTransFactor = DataGrid(ColIdx, RowIdx).Value
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Item takes column then row, so Item(1, 0) is gas converted to oil. All sixteen cells are
    ''' overwritten, and the four rows must already exist, which SetupGridConversion ensures.
    ''' </summary>
    Private Sub ReadTransformationFactorsFromDataNode()
        With Me.gridConversionFactors
            .Item(0, 0).Value = DataNode.GasToGasTransFactor
            ' Gas-to-oil and gas-to-water use a multiplier of 1000, matching the gas column's "k"
            ' rate units in the headers.
            .Item(1, 0).Value = ConvertFromFieldToGuiUnitsString(DataNode.GasToOilTransFactor, PhysicalQuantityList.ftCGR, 1000, 1)
            .Item(2, 0).Value = ConvertFromFieldToGuiUnitsString(DataNode.GasToWaterTransFactor, PhysicalQuantityList.ftCGR, 1000, 1)
            .Item(3, 0).Value = ConvertFromFieldToGuiUnitsString(DataNode.GasToUdfTransFactor, GUINode.ParentModel.UdfGasWeightPhysicalQuantity, GUINode.ParentModel.UdfGasWeightFieldToMetricConversionMultiplier, 1)
            .Item(0, 1).Value = ConvertFromFieldToGuiUnitsString(DataNode.OilToGasTransFactor, PhysicalQuantityList.ftGOR, 1, 1)
            ' Oil and water to oil or water stay unconverted because both sides are liquid rates
            ' in the same units.
            .Item(1, 1).Value = DataNode.OilToOilTransFactor
            .Item(2, 1).Value = DataNode.OilToWaterTransFactor
            .Item(3, 1).Value = ConvertFromFieldToGuiUnitsString(DataNode.OilToUdfTransFactor, GUINode.ParentModel.UdfLiquidWeightPhysicalQuantity, 1, 1)
            .Item(0, 2).Value = ConvertFromFieldToGuiUnitsString(DataNode.WaterToGasTransFactor, PhysicalQuantityList.ftGOR, 1, 1)
            .Item(1, 2).Value = DataNode.WaterToOilTransFactor
            .Item(2, 2).Value = DataNode.WaterToWaterTransFactor
            .Item(3, 2).Value = ConvertFromFieldToGuiUnitsString(DataNode.WaterToUdfTransFactor, GUINode.ParentModel.UdfLiquidWeightPhysicalQuantity, 1, 1)
            .Item(0, 3).Value = ConvertFromFieldToGuiUnitsString(DataNode.UdfToGasTransFactor, GUINode.ParentModel.UdfTransformationToGasPhysicalQuantity, 1, 1)
            .Item(1, 3).Value = ConvertFromFieldToGuiUnitsString(DataNode.UdfToOilTransFactor, GUINode.ParentModel.UdfTransformationToLiquidPhysicalQuantity, GUINode.ParentModel.UdfTransformationToLiquidFieldToMetricConversionMultiplier, 1)
            .Item(2, 3).Value = ConvertFromFieldToGuiUnitsString(DataNode.UdfToWaterTransFactor, GUINode.ParentModel.UdfTransformationToLiquidPhysicalQuantity, GUINode.ParentModel.UdfTransformationToLiquidFieldToMetricConversionMultiplier, 1)
            .Item(3, 3).Value = DataNode.UdfToUdfTransFactor
        End With
    End Sub

    ''' <summary>
    ''' Assumes the grid already has four columns, since only their headers are set. Clearing and
    ''' re-adding four rows discards every cell value, so the grid is empty until the read method
    ''' runs again.
    ''' </summary>
    Private Sub SetupGridConversion()
        With Me.gridConversionFactors
            .Columns(0).HeaderCell.Value = "To gas" & Environment.NewLine & "(" & UnitsLabel.GasRate_k & ")"
            .Columns(1).HeaderCell.Value = "To oil" & Environment.NewLine & "(" & UnitsLabel.LiqRate & ")"
            .Columns(2).HeaderCell.Value = "To water" & Environment.NewLine & "(" & UnitsLabel.LiqRate & ")"
            ' The Udf name and rate units come from the parent model, so rerunning this relabels
            ' the Udf column and row after those change.
            .Columns(3).HeaderCell.Value = "To " & GUINode.ParentModel.UdfName & Environment.NewLine & "(" & GUINode.ParentModel.UdfRateUnitsString & ")"
            .Rows.Clear()
            .Rows.Add(4)
            ' Row headers show "1" unit of the source phase, so each cell reads as the amount of
            ' target phase per one unit of source.
            .Rows(0).HeaderCell.Value = "From gas" & Environment.NewLine & "(1 " & UnitsLabel.GasRate_k & ")"
            .Rows(1).HeaderCell.Value = "From oil" & Environment.NewLine & "(1 " & UnitsLabel.LiqRate & ")"
            .Rows(2).HeaderCell.Value = "From water" & Environment.NewLine & "(1 " & UnitsLabel.LiqRate & ")"
            .Rows(3).HeaderCell.Value = "From " & GUINode.ParentModel.UdfName & Environment.NewLine & "(1 " & GUINode.ParentModel.UdfRateUnitsString & ")"
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Casts the base form's scenario entity on every access; a non-node entity makes CType throw
    ''' an InvalidCastException.
    ''' </summary>
    Public ReadOnly Property DataNode As NodeProperties
        Get
            Return CType(MyScenarioEntity, NodeProperties)
        End Get
    End Property

    ''' <summary>
    ''' Casts the base form's model entity; its ParentModel supplies the Udf quantities and
    ''' multipliers used by the conversions above.
    ''' </summary>
    Public ReadOnly Property GUINode As Node
        Get
            Return CType(MyModelEntity, Node)
        End Get
    End Property

End Class
