' Fills a summary grid with oil and gas figures for the reservoir or field on the current
' wells-grid row, one column pair per run scenario. It also sets up approval filters on the wells,
' nodes and modifications grids, changes the approval state of selected rows as one grouped undo,
' maps grid cells to per-scenario entities, and clears categorisation menu items. In the summary
' grid, column s holds oil figures and column s + m_NumberOfRunScenarios holds gas figures for
' scenario s. Rows 0 to 5 hold in-place volume, secondary in-place volume, cumulative at
' prediction start, its recovery percentage, the ultimate-recovery limit and its percentage.
' m_NameInSummaryTable is shared by UpdateReservoirSummaryTable and ClearSummaryTable: clearing it
' to "" makes the next update rewrite the summary label.
Partial Friend Class MACTableForm
    Inherits ModelViewControl

    ''' <summary>
    ''' Name of the entity whose title is in SummaryLabel, compared on each update so the label is
    ''' only rewritten when the selected entity changes.
    ''' </summary>
    Private m_NameInSummaryTable As String
    Private Sub UpdateReservoirSummaryTable()
        Dim l_TargetEntity As EntityInModel = Nothing
        Dim l_yCumTotalLiquid As Double

        ' While SuspendRefresh is set the grid keeps whatever it last showed.
        If SuspendRefresh Then Exit Sub

        ' With no current cell the target stays Nothing, and the table is cleared below.
        If WellsDGV.CurrentCell IsNot Nothing Then

            ' The field column's Tag and the reservoir column's Tag each hold an EntityInModel, so
            ' the checkbox picks which level is summarised.
            If DisplayFieldCheckBox.Checked Then
                l_TargetEntity = WellsDGV.Item(m_FieldClm.Index, WellsDGV.CurrentCell.RowIndex).Tag
            Else
                l_TargetEntity = WellsDGV.Item(m_ReservoirClm.Index, WellsDGV.CurrentCell.RowIndex).Tag
            End If
        End If
        If l_TargetEntity Is Nothing Then
            ClearSummaryTable()

        Else
            'If this function seems to be called repeatedly with the same reservoir row in the wells table
            'then there is no point refreshing all the values in the summary table.
            If m_NameInSummaryTable <> l_TargetEntity.Name Then
                ' Only the label is guarded by the name cache; the scenario loop below recomputes
                ' every value on each call.
                If DisplayFieldCheckBox.Checked Then
                    SummaryLabel.Text = "Field Summary for " & l_TargetEntity.Name
                Else
                    SummaryLabel.Text = "Reservoir Summary for " & l_TargetEntity.Name
                End If
                m_NameInSummaryTable = l_TargetEntity.Name
            End If

            ' The counter is 1-based because column 0 of the summary grid is not written here,
            ' while Scenarios is 0-based. For example, with 3 run scenarios, scenario index 0
            ' writes oil to column 1 and gas to column 4.
            For l_ScenarioCounter As Integer = 1 To m_NumberOfRunScenarios
                Dim yCumOilInclDisabled As Double
                Dim yFieldOIP As Double, yFieldGIP As Double, yCumOilAtStart As Double
                Dim ySecondryGIP As Double, yFieldSecondaryGIP As Double, yCumGasAtStart As Double
                Dim yCumGasInclDisabled As Double
                Dim yFieldProperties As HcFieldProperties
                Dim yReservoirProperties As ReservoirProperties

                ' Indexing the entity by a scenario yields its properties for that scenario, cast
                ' to the field or reservoir type to match the checkbox.
                If DisplayFieldCheckBox.Checked Then
                    yFieldProperties = DirectCast(l_TargetEntity(ParentModel.Scenarios(l_ScenarioCounter - 1)), HcFieldProperties)
                Else
                    yReservoirProperties = DirectCast(l_TargetEntity(ParentModel.Scenarios(l_ScenarioCounter - 1)), ReservoirProperties)
                End If

                If DisplayFieldCheckBox.Checked Then
                    With yFieldProperties
                        yFieldOIP = .STOIIP
                        yCumOilAtStart = .HcField.CumOilAtPredStart
                        'This seems to indicate that there is no MB to update.
                        Try
                            ' Any exception from the limit call becomes NaN, which skips the unit
                            ' conversion further down.
                            yCumOilInclDisabled = .LiquidUR_Limit(IncludeDisabledWellsCheckBox.Checked, True)
                        Catch ex As Exception
                            yCumOilInclDisabled = Double.NaN
                        End Try
                    End With
                Else
                    With yReservoirProperties
                        yFieldOIP = .MaterialBalance.STOIIP
                        yCumOilAtStart = .Reservoir.CumOilAtPredStart
                        Try
                            yCumOilInclDisabled = .LiquidUR_Limit(IncludeDisabledWellsCheckBox.Checked, True)
                        Catch ex As Exception
                            yCumOilInclDisabled = Double.NaN
                        End Try
                    End With
                End If
                ' When STOIIP is NaN, row 0 shows a text marker and the percentage rows 3 and 5
                ' are blanked, because there is no volume to divide by.
                If Double.IsNaN(yFieldOIP) Then
                    If CStr(dgvWellSummary(l_ScenarioCounter, 0).Value) <> "Material Not Set" Then
                        dgvWellSummary(l_ScenarioCounter, 0).Value = "Material Balance Not Set"
                    End If

                Else
                    ' The field value is divided by 1,000,000 before conversion to display units;
                    ' the cumulative values for rows 2 and 4 get the same treatment, so their
                    ' ratios to this value stay in matching units.
                    yFieldOIP = ParentModel.ConvertFromFieldToGuiUnitsDbl(yFieldOIP / 1000000, PhysicalQuantityList.ftLiquidCumulative, 1, 1)
                    ' Each cell is written only when its formatted text differs from the current
                    ' text, so unchanged cells are not reassigned on repeated refreshes.
                    If CStr(dgvWellSummary(l_ScenarioCounter, 0).Value) <> Strings.FormatNumber(yFieldOIP, 2) Then
                        dgvWellSummary(l_ScenarioCounter, 0).Value = Strings.FormatNumber(yFieldOIP, 2)
                    End If
                End If
                ' Row 1 of an oil column is always blank; only gas fills the secondary in-place
                ' row.
                If CStr(dgvWellSummary(l_ScenarioCounter, 1).Value) <> "" Then
                    dgvWellSummary(l_ScenarioCounter, 1).Value = ""
                End If
                yCumOilAtStart = ParentModel.ConvertFromFieldToGuiUnitsDbl(yCumOilAtStart / 1000000, PhysicalQuantityList.ftLiquidCumulative, 1, 1)
                If CStr(dgvWellSummary(l_ScenarioCounter, 2).Value) <> Strings.FormatNumber(yCumOilAtStart, 2) Then
                    dgvWellSummary(l_ScenarioCounter, 2).Value = Strings.FormatNumber(yCumOilAtStart, 2)
                End If
                If Double.IsNaN(yFieldOIP) Then
                    If CStr(dgvWellSummary(l_ScenarioCounter, 3).Value) <> "" Then
                        dgvWellSummary(l_ScenarioCounter, 3).Value = ""
                    End If
                Else
                    ' Recovery fraction at prediction start. For example, 12.5 cumulative over 250
                    ' in place gives 0.05, which FormatPercent shows as "5.00%".
                    l_yCumTotalLiquid = yCumOilAtStart / yFieldOIP
                    If CStr(dgvWellSummary(l_ScenarioCounter, 3).Value) <> FormatPercent(l_yCumTotalLiquid, 2) Then
                        dgvWellSummary(l_ScenarioCounter, 3).Value = FormatPercent(l_yCumTotalLiquid, 2)
                    End If
                End If
                If Not Double.IsNaN(yCumOilInclDisabled) Then
                    yCumOilInclDisabled = ParentModel.ConvertFromFieldToGuiUnitsDbl(yCumOilInclDisabled / 1000000, PhysicalQuantityList.ftLiquidCumulative, 1, 1)
                End If
                If CStr(dgvWellSummary(l_ScenarioCounter, 4).Value) <> Strings.FormatNumber(yCumOilInclDisabled, 2) Then
                    dgvWellSummary(l_ScenarioCounter, 4).Value = Strings.FormatNumber(yCumOilInclDisabled, 2)
                End If
                If Double.IsNaN(yFieldOIP) Then
                    If CStr(dgvWellSummary(l_ScenarioCounter, 5).Value) <> "" Then
                        dgvWellSummary(l_ScenarioCounter, 5).Value = ""
                    End If
                Else
                    ' Same ratio using the ultimate-recovery limit, for example 100 over 250 gives
                    ' "40.00%".
                    l_yCumTotalLiquid = yCumOilInclDisabled / yFieldOIP
                    If CStr(dgvWellSummary(l_ScenarioCounter, 5).Value) <> FormatPercent(l_yCumTotalLiquid, 2) Then
                        dgvWellSummary(l_ScenarioCounter, 5).Value = FormatPercent(l_yCumTotalLiquid, 2)
                    End If
                End If

                If DisplayFieldCheckBox.Checked Then
                    With yFieldProperties
                        yFieldGIP = .GIIP
                        yFieldSecondaryGIP = .SGIIP
                        ' Gas produced at prediction start excludes lift gas. For example, 500
                        ' total minus 120 lift gives 380.
                        yCumGasAtStart = .HcField.CumTotalGasAtPredStart - .HcField.CumLiftGasAtPredStart
                        'This seems to indicate that there is no MB to update.
                        Try
                            yCumGasInclDisabled = .ProducedGasUR_Limit(IncludeDisabledWellsCheckBox.Checked, True)
                        Catch ex As Exception
                            yCumGasInclDisabled = Double.NaN
                        End Try
                    End With
                Else
                    With yReservoirProperties
                        yFieldGIP = .MaterialBalance.GIIP
                        yFieldSecondaryGIP = .MaterialBalance.SGIIP
                        yCumGasAtStart = .Reservoir.CumTotalGasAtPredStart - .Reservoir.CumLiftGasAtPredStart
                        Try
                            yCumGasInclDisabled = .ProducedGasUR_Limit(IncludeDisabledWellsCheckBox.Checked, True)
                        Catch ex As Exception
                            yCumGasInclDisabled = Double.NaN
                        End Try
                    End With
                End If

                ' Gas rows use the column offset by m_NumberOfRunScenarios. A NaN GIIP blanks the
                ' secondary cell as well as showing the marker.
                If Double.IsNaN(yFieldGIP) Then
                    If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 0).Value) <> "Material Balance Not Set" Then
                        dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 0).Value = "Material Balance Not Set"
                    End If
                    If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 1).Value) <> "" Then
                        dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 1).Value = ""
                    End If
                Else
                    yFieldGIP = ParentModel.ConvertFromFieldToGuiUnitsDbl(yFieldGIP / 1000000, PhysicalQuantityList.ftGasCumulative, 0.001, 1)
                    ' Secondary GIIP goes through the same scaling and conversion as GIIP so both
                    ' rows show the same units.
                    ySecondryGIP = ParentModel.ConvertFromFieldToGuiUnitsDbl(yFieldSecondaryGIP / 1000000, PhysicalQuantityList.ftGasCumulative, 0.001, 1)
                    If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 0).Value) <> Strings.FormatNumber(yFieldGIP, 2) Then
                        dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 0).Value = Strings.FormatNumber(yFieldGIP, 2)
                    End If
                    If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 1).Value) <> Strings.FormatNumber(ySecondryGIP, 2) Then
                        dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 1).Value = Strings.FormatNumber(ySecondryGIP, 2)
                    End If
                End If
                ' Unlike the other gas values, cumulative gas at start is not divided by 1,000,000
                ' here and is passed different conversion factors.
                yCumGasAtStart = ParentModel.ConvertFromFieldToGuiUnitsDbl(yCumGasAtStart, PhysicalQuantityList.ftGasCumulative, 0.000000001, 0.000001)
                If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 2).Value) <> Strings.FormatNumber(yCumGasAtStart, 2) Then
                    dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 2).Value = Strings.FormatNumber(yCumGasAtStart, 2)
                End If
                If Double.IsNaN(yFieldGIP) Then
                    If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 3).Value) <> "" Then
                        dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 3).Value = ""
                    End If
                Else
                    ' Gas recovery percentage, computed only when GIIP is a number, reusing
                    ' l_yCumTotalLiquid as scratch.
                    l_yCumTotalLiquid = yCumGasAtStart / yFieldGIP
                    If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 3).Value) <> FormatPercent(l_yCumTotalLiquid, 2) Then
                        dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 3).Value = FormatPercent(l_yCumTotalLiquid, 2)
                    End If
                End If
                'The conversion factor from MMm3 to BCF is hardcoded.
                If Not Double.IsNaN(yCumGasInclDisabled) Then
                    yCumGasInclDisabled = ParentModel.ConvertFromFieldToGuiUnitsDbl(yCumGasInclDisabled / 1000000, PhysicalQuantityList.ftGasCumulative, 0.001, 1)
                End If
                If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 4).Value) <> Strings.FormatNumber(yCumGasInclDisabled, 2) Then
                    dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 4).Value = Strings.FormatNumber(yCumGasInclDisabled, 2)
                End If
                If Double.IsNaN(yFieldGIP) Then
                    If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 5).Value) <> "" Then
                        dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 5).Value = ""
                    End If
                Else
                    l_yCumTotalLiquid = yCumGasInclDisabled / yFieldGIP
                    If CStr(dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 5).Value) <> FormatPercent(l_yCumTotalLiquid, 2) Then
                        dgvWellSummary(l_ScenarioCounter + m_NumberOfRunScenarios, 5).Value = FormatPercent(l_yCumTotalLiquid, 2)
                    End If
                End If
            Next

            ' Columns are resized once after all scenarios are written, not per cell.
            dgvWellSummary.AutoResizeColumns()
        End If

    End Sub

    ''' <summary>
    ''' Blanks every cell from column 1 onward in all rows, leaving column 0 untouched. It also
    ''' resets the name cache so the next update sets the summary label again.
    ''' </summary>
    Private Sub ClearSummaryTable()
        Dim yColCnt As Integer, yRowCnt As Integer

        For yRowCnt = 0 To dgvWellSummary.RowCount - 1
            For yColCnt = 1 To dgvWellSummary.ColumnCount - 1

                dgvWellSummary(yColCnt, yRowCnt).Value = ""

            Next
        Next
        m_NameInSummaryTable = ""

    End Sub

    ''' <summary>
    ''' Filters created by CreateApprovalFilters, one per grid and property; the wells grid has two.
    ''' </summary>
    Private WellApprovalFilter As FilterForDgvOnProperty
    Private WellEnabledFilter As FilterForDgvOnProperty
    Private NodeApprovalFilter As FilterForDgvOnProperty
    Private ModificationApprovalFilter As FilterForDgvOnProperty

    ''' <summary>
    ''' Each filter links a property, found by reflection, to a data grid, puts its indicator in a
    ''' column of the matching headers grid, and names the entity type it applies to.
    ''' Type.GetProperty returns Nothing if the property name is not found.
    ''' </summary>
    Private Sub CreateApprovalFilters()
        'Note that the manner of setting a property on some type of entity is implicitly an instruction to 
        'allow filters on that property for entities of that type.
        WellApprovalFilter = New FilterForDgvOnProperty(GetType(EntityInModel).GetProperty("ApprovalStatus"), WellsDGV)
        WellApprovalFilter.ColumnForIndicator = WellsHeadersDGV.Columns(0)
        WellApprovalFilter.SetTypeNameOfEntityFiltered("Well")
        ' The second wells filter works on Well.CollectiveStatus and uses header column 1, next to
        ' the approval indicator in column 0.
        WellEnabledFilter = New FilterForDgvOnProperty(GetType(Well).GetProperty("CollectiveStatus"), WellsDGV)
        WellEnabledFilter.ColumnForIndicator = WellsHeadersDGV.Columns(1)
        WellEnabledFilter.SetTypeNameOfEntityFiltered("Well")
        NodeApprovalFilter = New FilterForDgvOnProperty(GetType(EntityInModel).GetProperty("ApprovalStatus"), NodesDGV)
        NodeApprovalFilter.ColumnForIndicator = NodesHeadersDGV.Columns(0)
        NodeApprovalFilter.SetTypeNameOfEntityFiltered("Node")
        ModificationApprovalFilter = New FilterForDgvOnProperty(GetType(EntityInModel).GetProperty("ApprovalStatus"), ModificationsDGV)
        ModificationApprovalFilter.ColumnForIndicator = ModificationsHeadersDGV.Columns(0)
        ModificationApprovalFilter.SetTypeNameOfEntityFiltered("Modification")
    End Sub

    ''' <summary>
    ''' Shared by four menu items; the sender decides the target state, and any sender other than
    ''' the Endorsed, Approved or Submitted items falls through to Working.
    ''' </summary>
    Private Sub SetToNewApprovalToolStripMenuItem(sender As Object, e As EventArgs) Handles SetToWorkingToolStripMenuItem.Click, SetToSubmittedToolStripMenuItem.Click, SetToApprovedToolStripMenuItem.Click, SetToEndorsedToolStripMenuItem.Click
        Try
            Dim yDGV As EvvezoDataGridView = GetActiveDGV()
            Dim l_NewApproval As EntityInModel.ApprovalStates
            ' Exits before an undo group is created, so an empty selection leaves no record.
            If yDGV.SelectedVisibleCells.Count = 0 Then Exit Sub
            If sender Is SetToEndorsedToolStripMenuItem Then
                l_NewApproval = EntityInModel.ApprovalStates.Endorsed
            ElseIf sender Is SetToApprovedToolStripMenuItem Then
                l_NewApproval = EntityInModel.ApprovalStates.Approved
            ElseIf sender Is SetToSubmittedToolStripMenuItem Then
                l_NewApproval = EntityInModel.ApprovalStates.Submitted
            Else
                l_NewApproval = EntityInModel.ApprovalStates.Working
            End If
            ' The group edit collects one lower edit per changed entity, so all the changes are
            ' undone together.
            Dim yGroupUndo As New UserEdit(ParentModel, "Changing Approval States")
            For Each l_Well As EntityInModel In GetSelectedRowEntities()
                ' Entities already in the target state are skipped, so they get no lower edit.
                If l_Well.ApprovalStatus <> l_NewApproval Then
                    ' The lower edit is created before the status change and is attached to the
                    ' group.
                    Dim lowerEdit As New UserEdit(l_Well, yGroupUndo)
                    l_Well.SetApprovalStatusWithChecks(l_NewApproval)
                    RefreshRowDetails(l_Well, GetActiveDGV)
                End If
            Next
            ' A group with no lower edits (nothing changed) is deleted instead of submitted to the
            ' database.
            If yGroupUndo.LowerEdits.Count > 0 Then
                yGroupUndo.SubmitGroupToDbForUndoChanges()
            Else
                yGroupUndo.Delete()
            End If
            ' The approval table is refreshed once after the loop, even when nothing changed.
            UpdateApprovalTable(yDGV)

        Catch ex As Exception
            ' Any exception is passed to ErrorsFromGUI rather than propagated to the menu click.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    'Activated by clicking on a cell, or by adding a well.
    Private Function GetWellInScenario(ByVal columnIndex As Integer, ByVal rowIndex As Integer) As WellProperties
        ' Returns Nothing for out-of-range or deleted rows. DirectCast throws InvalidCastException
        ' if the cell's entity is not a WellProperties.
        Dim l_Entity As EntityInScenario = GetDataEntityInScenario(WellsDGV, columnIndex, rowIndex)
        If l_Entity IsNot Nothing Then
            Return DirectCast(l_Entity, WellProperties)
        Else
            Return Nothing
        End If
    End Function

    'Activated by clicking on a cell, or by adding a well.
    Private Function GetNodeInScenario(ByVal columnIndex As Integer, ByVal rowIndex As Integer) As NodeProperties
        ' Same as GetWellInScenario but for the nodes grid and NodeProperties.
        Dim l_Entity As EntityInScenario = GetDataEntityInScenario(NodesDGV, columnIndex, rowIndex)
        If l_Entity IsNot Nothing Then
            Return DirectCast(l_Entity, NodeProperties)
        Else
            Return Nothing
        End If
    End Function

    'Core function to retrieve a data entity associated with a particuar cell.
    Private Function GetDataEntityInScenario(ByVal dgvTable As EvvezoDataGridView, ByVal columnIndex As Integer, ByVal rowIndex As Integer) As EntityInScenario

        ' Negative indices, such as the header row at -1, and indices past the grid's size return
        ' Nothing instead of throwing.
        If rowIndex < 0 OrElse rowIndex >= dgvTable.RowCount OrElse columnIndex < 0 OrElse columnIndex >= dgvTable.ColumnCount Then Return Nothing
        Dim l_TargetEntity As EntityInModel
        ' The row Tag holds the model entity; a missing or deleted entity gives Nothing.
        l_TargetEntity = dgvTable.Rows(rowIndex).Tag

        If l_TargetEntity Is Nothing OrElse l_TargetEntity.IsDeleted Then Return Nothing
        Dim l_Scenario As Scenario
        ' Each column maps to a scenario through FilterAndScenarioForThisColumn, so the same row
        ' yields a different scenario entity per column.
        l_Scenario = EvvezoDataGridView.FilterAndScenarioForThisColumn(dgvTable.Columns(columnIndex)).Scenario
        Return l_TargetEntity(l_Scenario)

    End Function

    ''' <summary>
    ''' Does nothing while the list is Nothing. Otherwise it clears the Tag of each listed item and
    ''' of its ToolStripMenuItem children, removes the item from AssignToCategoryToolStripMenuItem,
    ''' and then empties the list.
    ''' </summary>
    Private Sub ClearCategorisationMenuItems()
        If m_CategorisationMenuItemsToClear IsNot Nothing Then
            For Each currentLevelItems As ToolStripMenuItem In m_CategorisationMenuItemsToClear
                For Each objMenuItem As Object In currentLevelItems.DropDownItems
                    ' Drop-down entries that are not ToolStripMenuItem, such as separators, are
                    ' skipped.
                    If TypeOf objMenuItem Is ToolStripMenuItem Then
                        CType(objMenuItem, ToolStripMenuItem).Tag = Nothing
                    End If
                Next
                currentLevelItems.Tag = Nothing
                AssignToCategoryToolStripMenuItem.DropDownItems.Remove(currentLevelItems)
            Next
            m_CategorisationMenuItemsToClear.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Supplies the approval manager's context menu as this view's context menu.
    ''' </summary>
    Friend Overrides ReadOnly Property ViewSpecificContextMenu As ContextMenuStrip
        Get
            Return ApprovalManagerContextMenuStrip
        End Get
    End Property
End Class
