' Provides two grid-editing forms, one for planned changes and one for recurrent payments. The
' planned-change form is bound to PlannedChange rows. CreateTableSpecificColumns defines its
' columns in named groups, InitializeColumns then finds those columns by name and fills their
' drop-down lists from the parent model, and IsCellSupposedToBeReadOnly locks individual cells
' based on the row's presentation model. The recurrent-payment form is unbound: it copies entity
' values into cells, and when a checkbox cell changes it enables or disables the related cells
' through EnableCell and DisableCell. Both forms find columns by string name, so a renamed column
' breaks each lookup that uses that name.
Imports System.Data.Common

Public Class TableEditPlannedChangeForm
    Inherits TableEditFormDataBound

    ''' <summary>
    ''' Header text for the user-defined-rate constraint column, built from the model's UDF name;
    ''' for example, a UdfName of "Sand" gives "Sand Rate_Constraint".
    ''' </summary>
    Private ReadOnly Property UdfRateConstraintColumnName As String
        Get
            Return ParentModel.UdfName & " Rate_Constraint"
        End Get
    End Property


    Sub New(Parent_Model As Model)
        MyBase.New(Parent_Model, GetType(PlannedChange), "Planned Change")
    End Sub

    Protected Overrides Sub CreateTableSpecificColumns()
        ' Each AddColumn call passes, in order: the bound property name, the header, the cell
        ' type, the group, the unit label and a Boolean flag. ColGrp is reassigned before each
        ' block, so each column joins the group that was set most recently above it.
        Dim ColGrp As String = "Frozen"
        AddColumn("ApprovalStatusString", "Approval", ColumnTypes.Text, ColGrp, "", True)
        AddColumn("ScenarioName", "Scenario", ColumnTypes.Text, ColGrp, "", True)
        AddColumn("Name", "Planned Change Name", ColumnTypes.Text, ColGrp, "", False)

        ColGrp = "Basic Data"

        AddColumn("EntityForModificationName", "Well or Node to Change", ColumnTypes.ComboBox, ColGrp, "", False)
        AddColumn("OmitFromImpactReport", "Omit from Impact Report", ColumnTypes.Check, ColGrp, "", False)
        AddColumn("WorkSequenceName", "Work Sequence", ColumnTypes.Text, ColGrp, "", True)

        ' The flag here is True exactly when the model has no projects, so this column's setting
        ' depends on the model's project list at the time the columns are built.
        AddColumn("ProjectName", "Project", ColumnTypes.ComboBox, ColGrp, "", Not ParentModel.Projects.Any)
        ' This column is added only when the model flag is set. InitializeColumns checks the same
        ' flag before it looks the column up, because the lookup would find nothing otherwise.
        If ParentModel.ShowProjectGroupOverridingControlsToUser Then _
            AddColumn("ProjectGroupOverridingName", "Project Group Overriding", ColumnTypes.ComboBox, ColGrp, "", False)

        AddColumn("ActivityGroupName", "Activity Group", ColumnTypes.ComboBox, ColGrp, "", False)
        AddColumn("ActivityGroupEndLinkText", "Activity Group End Link", ColumnTypes.ComboBox, ColGrp, "", False)
        AddColumn("ActivityGroupEndLagText", "Activity Group End Lag", ColumnTypes.Text, ColGrp, "", False)

        AddColumn("TerminationDate", "Completion Date", ColumnTypes.asDate, ColGrp, "", False)
        ' The DirectCast succeeds only if AddColumn created a DataGridViewCalendarColumn for
        ' asDate; any other column type throws InvalidCastException. The format is applied
        ' immediately after the column is added so that the completion date uses the app's stored
        ' date-and-time format.
        DirectCast(DGVEditTable.Columns("TerminationDate"), DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateAndTimeFormat
        AddColumn("CostText", "Cost", ColumnTypes.Text, ColGrp, "MM", False)
        AddColumn("Currency", "Currency", ColumnTypes.ComboBox, ColGrp, "", False)
        AddColumn("CashFlowName", "Cash-Flow", ColumnTypes.ComboBox, ColGrp, "", False)
        AddColumn("RepeatIntervalAsString", "Repeat Interval", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("RepeatTimeUnit", "Repeat Time Unit", ColumnTypes.ComboBox, ColGrp, "", False)
        AddColumn("HasRepeatEndDate", "Repeat Has End Date", ColumnTypes.Check, ColGrp, "", False)
        AddColumn("RepeatEndDate", "Repeat End Date", ColumnTypes.asDate, ColGrp, "", False)
        ' Same cast and format as the completion date, so both date columns display dates the same
        ' way.
        DirectCast(DGVEditTable.Columns("RepeatEndDate"), DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateAndTimeFormat

        ColGrp = "Constraints"

        AddColumn("MaxWellCount", "Max. Active Well Count", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("NewUptime", "New Uptime", ColumnTypes.Text, ColGrp, "", False)

        AddColumn("OilRateConstraint", "Oil Rate Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.LiqRate, False)
        AddColumn("WaterRateConstraint", "Water Rate Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.LiqRate, False)
        AddColumn("LiquidRateConstraint", "Liquid Rate Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.LiqRate, False)

        AddColumn("TotalGasRateConstraint", "Total Gas Rate Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.GasRate_k, False)
        AddColumn("LiftGasRateConstraint", "LiftGas Rate Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.GasRate_k, False)
        AddColumn("LiftGasUsedRateConstraint", "LiftGas Used Rate Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.GasRate_k, False)
        AddColumn("ProducedGasRateConstraint", "Produced Gas Rate Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.GasRate_k, False)

        ' Both the header and the unit label come from the model. The bound property name stays
        ' fixed while the visible header follows the UDF name.
        AddColumn("UDFRateConstraint", UdfRateConstraintColumnName, ColumnTypes.Text, ColGrp, ParentModel.UdfRateUnitsString, False)

        AddColumn("WaterCutConstraint", "Water-cut Constraint", ColumnTypes.Text, ColGrp, "Fraction", False)
        AddColumn("TGORConstraint", "TGOR Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.GasToLiqRatio, False)
        AddColumn("PGORConstraint", "PGOR Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.GasToLiqRatio, False)
        AddColumn("InjectionWaterConstraint", "Injection Water Rate Constraint", ColumnTypes.Text, ColGrp, m_UnitLabel.LiqRate, False)
        AddColumn("InjectionGasConstraint", "Injection Gas Rate Constraint", ColumnTypes.Number, ColGrp, m_UnitLabel.GasRate_k, False)
        AddColumn("PowerSuppliedConstraint", "Power Supplied Constraint", ColumnTypes.Number, ColGrp, m_UnitLabel.PowerRate, False)
        AddColumn("GhgConstraint", "Greenhouse Gases Rate Constraint", ColumnTypes.Number, ColGrp, m_UnitLabel.GhgRate, False)
        AddColumn("CO2FractionConstraint", "CO2 Fraction Constraint", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("H2SFractionConstraint", "H2S Fraction Constraint", ColumnTypes.Text, ColGrp, "", False)

        AddColumn("MinimumTotalGasToLiquidRatio", "Min. Total Gas:Liquid Ratio", ColumnTypes.Text, ColGrp, m_UnitLabel.GasToLiqRatio, False)


        ColGrp = "Abandonment"

        AddColumn("AbandonmentOilRate", "Abandonment Oil Rate", ColumnTypes.Text, ColGrp, m_UnitLabel.LiqRate, False)
        AddColumn("AbandonmentGasRate", "Abandonment Gas Rate", ColumnTypes.Text, ColGrp, m_UnitLabel.GasRate_k, False)
        AddColumn("AbandonmentWaterCut", "Abandonment WaterCut", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("AbandonmentGOR", "Abandonment GOR", ColumnTypes.Text, ColGrp, m_UnitLabel.GasToLiqRatio, False)

        ColGrp = "Pressure"

        AddColumn("PipelineName", "Pipeline Table", ColumnTypes.BrowseDB, ColGrp, "", False)

        AddColumn("NewPI", "PI", ColumnTypes.Text, ColGrp, m_UnitLabel.LiquidProductivityIndex, False)

        AddColumn("ManifoldOrBottomHolePressure", "Manifold/bottom-hole Pressure", ColumnTypes.Text, ColGrp, m_UnitLabel.PressureAbs, False)
        AddColumn("PipeEndOrTubingHeadPressure", "Pipe-end/tubing-head Pressure", ColumnTypes.Text, ColGrp, m_UnitLabel.PressureAbs, False)

        ColGrp = "Multipliers"

        AddColumn("RateMultiplier", "Rate Multiplier", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("ReservesMultiplier", "Reserves Multiplier", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("ValueMultiplier", "Value Multiplier", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("PowerUsedMultiplier", "Power Used Multiplier", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("FuelConsumptionMultiplier", "Fuel Consumption Multiplier", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("GHGMultiplier", "Greenhouse Gas Multiplier", ColumnTypes.Text, ColGrp, "", False)

        ColGrp = "Parent"

        AddColumn("NewParentNodeName", "New Parent Node", ColumnTypes.ComboBox, ColGrp, "", False)
        AddColumn("NewStepParentNodeName", "New Step-parent Node", ColumnTypes.ComboBox, ColGrp, "", False)

        AddColumn("OilFractionToStepParent", "Oil Fraction to Step-Parent", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("WaterFractionToStepParent", "Water Fraction to Step-Parent", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("GasFractionToStepParent", "Gas Fraction to Step-Parent", ColumnTypes.Text, ColGrp, "", False)
        AddColumn("UDFFractionToStepParent", "UserDefinedRate Fraction to Step-Parent", ColumnTypes.Text, ColGrp, "", False)

        ' The base implementation runs only after every planned-change column above has been
        ' added.
        MyBase.CreateTableSpecificColumns()
    End Sub

    Protected Overrides Sub InitializeColumns()
        ' Assigning a general DataGridViewColumn to a DataGridViewComboBoxColumn variable without
        ' a cast depends on implicit narrowing conversion. If the column is not a combo column,
        ' this line fails at run time.
        Dim well_name_Combo As DataGridViewComboBoxColumn = DGVEditTable.Columns("EntityForModificationName")

        Dim NewParentColumn As DataGridViewComboBoxColumn = DGVEditTable.Columns("NewParentNodeName")

        Dim NewStepParentColumn As DataGridViewComboBoxColumn = DGVEditTable.Columns("NewStepParentNodeName")

        Dim ProjectCol As DataGridViewComboBoxColumn = CType(DGVEditTable.Columns("ProjectName"), DataGridViewComboBoxColumn)
        ' Gives the browse column the model database address and the pipeline item type, so
        ' browsing from a Pipeline Table cell opens pipeline entries.
        CType(DGVEditTable.Columns("PipelineName"), DataGridViewTextBoxBrowseColumn).SetDatabaseAddressAndItemType(ParentModel.Database.Address, EvvezoBrowser.TypesToOpen.Pipelines)

        Dim well_name_strings_list As New List(Of String)

        ' Parent choices start with a blank entry and "#NA". These two are offered alongside node
        ' names in both the new-parent and the new-step-parent lists.
        Dim can_be_new_parent_names_list As New List(Of String) From {"", "#NA"}

        ' Walks every node of every network once. Each node becomes a choice for the node to
        ' change, but only nodes whose NodeTypeIsBase is False are offered as a parent or
        ' step-parent.
        For Each net_work As Network In ParentModel.Networks
            For Each node As Node In net_work.Nodes
                well_name_strings_list.Add(node.Name)
                If Not node.NodeTypeIsBase Then can_be_new_parent_names_list.Add(node.Name)
            Next
        Next
        Call well_name_Combo.Items.AddRange(well_name_strings_list.ToArray)

        Call NewParentColumn.Items.AddRange(can_be_new_parent_names_list.ToArray)
        ' The same list is added to both parent columns, so the two columns offer identical
        ' choices.
        Call NewStepParentColumn.Items.AddRange(can_be_new_parent_names_list.ToArray)

        ' A VB array declared with upper bound Count holds Count+1 slots, which leaves room for a
        ' leading blank. For example, with 3 projects ProjectStrings runs from 0 to 3: slot 0 is
        ' "", and slots 1 to 3 hold the names of projects 0 to 2.
        Dim Projects_Length As Integer = ParentModel.Projects.Count
        Dim ProjectStrings(Projects_Length) As String
        ProjectStrings(0) = ""
        For i As Integer = 1 To Projects_Length
            ProjectStrings(i) = ParentModel.Projects.Item(i - 1).Name
        Next
        Call ProjectCol.Items.AddRange(ProjectStrings)

        ' The guard matches the condition used in CreateTableSpecificColumns. The list starts with
        ' a blank so that no project-group override can be chosen.
        If ParentModel.ShowProjectGroupOverridingControlsToUser Then
            Dim projectGroupOverridingName As DataGridViewComboBoxColumn = CType(DGVEditTable.Columns("ProjectGroupOverridingName"), DataGridViewComboBoxColumn)
            projectGroupOverridingName.Items.Add("")
            For Each pg As ProjectGroup In ParentModel.ProjectGroups
                projectGroupOverridingName.Items.Add(pg.Name)
            Next

        End If

        ' The repeat unit is limited to these three fixed choices.
        With CType(DGVEditTable.Columns("RepeatTimeUnit"), DataGridViewComboBoxColumn)
            .Items.Add("Year")
            .Items.Add("Month")
            .Items.Add("Day")
        End With

        ' Currency and cash-flow lists copy the model's string collections as they are, with no
        ' blank entry added first.
        Dim currencyColumn As DataGridViewComboBoxColumn = CType(DGVEditTable.Columns("Currency"), DataGridViewComboBoxColumn)
        For Each curr As String In ParentModel.Currencies
            currencyColumn.Items.Add(curr)
        Next

        Dim cashFlowNane_Combo As DataGridViewComboBoxColumn = CType(DGVEditTable.Columns("CashFlowName"), DataGridViewComboBoxColumn)
        For Each Cash_Flow_Name As String In ParentModel.CashFlows
            cashFlowNane_Combo.Items.Add(Cash_Flow_Name)
        Next

        ' The blank first entry lets a row have no activity group.
        Dim activityGroupNameCol As DataGridViewComboBoxColumn = CType(DGVEditTable.Columns("ActivityGroupName"), DataGridViewComboBoxColumn)
        activityGroupNameCol.Items.Add("")
        For Each activityGroup As ActivityGroup In ParentModel.ActivityGroups
            activityGroupNameCol.Items.Add(activityGroup.Name)
        Next

        With CType(DGVEditTable.Columns("ActivityGroupEndLinkText"), DataGridViewComboBoxColumn)
            .Items.Add("Link to Group Start")
            .Items.Add("Link to Group End")
        End With

    End Sub

    ''' <summary>
    ''' The row's DataBoundItem must be a PlannedChangePresentationModel, or the CType throws. The
    ''' read-only state comes from that row's own properties, so two rows can differ for the same
    ''' column.
    ''' </summary>
    Protected Overrides Function IsCellSupposedToBeReadOnly(rowIndex As Integer, columnIndex As Integer) As Boolean
        Dim RowData As PlannedChangePresentationModel = CType(DGVEditTable.Rows(rowIndex).DataBoundItem, PlannedChangePresentationModel)
        Select Case DGVEditTable.Columns(columnIndex).Name
            Case "ActivityGroupName"
                Return RowData.IsActivityGroupReadOnly
            Case "TerminationDate"
                Return RowData.AreDatesReadOnly
            ' Cost, currency and cash-flow are locked together whenever the row belongs to a work
            ' sequence.
            Case "CostText", "Currency", "CashFlowName"
                Return RowData.IsPartOfWorkSequence
            Case "RepeatEndDate"
                Return RowData.IsRepeatEndDateReadOnly
            ' Every column not listed above returns False from this method.
            Case Else
                Return False
        End Select
    End Function

End Class

''' <summary>
''' Grid form for recurrent payments that is not data-bound: values move between cells and entities
''' through ReadRowDataFromEntity and WriteRowDataToEntity.
''' </summary>
Public Class TableEditRecurrentPaymentForm
    Inherits TableEditFormUnbound

    Sub New(ByVal Parent_Model As Model)
        MyBase.New(Parent_Model, "Recurrent Payments Table")
    End Sub

    Protected Overrides Sub SetupTable()

    End Sub

    ''' <summary>
    ''' The base class fills its cells first. The entity must be a RecurrentPaymentProperties or the
    ''' CType throws. The scenario name and the recurrent payment's name are then written into cells
    ''' found by their column names.
    ''' </summary>
    Protected Overrides Sub ReadRowDataFromEntity(ByVal xRow As DataGridViewRow, ByVal xEntity As EntityInScenario)
        MyBase.ReadRowDataFromEntity(xRow, xEntity)
        With CType(xEntity, RecurrentPaymentProperties)
            xRow.Cells("Scenario").Value = .ParentScenario.ScenarioName
            xRow.Cells("Planned Change Name").Value = .RecurrentPayment.Name

        End With
    End Sub

    Protected Overrides Sub CreateTableSpecificColumns()
        Throw New NotImplementedException("Code not completed. Please contact Evvezo - " &
                                          "tel +44 20 7946 0000 or email future@evvezo.example. ")
    End Sub


    Private Sub SetupOtherComboBoxes()
        Dim networks As New Collections.Specialized.StringCollection
        Dim wells As New Collections.Specialized.StringCollection

        Dim projects As New Collections.Specialized.StringCollection
        projects.Add(" ")
        For Each pr As Project In ParentModel.Projects
            projects.Add(pr.Name)
        Next

    End Sub


    ''' <summary>
    ''' The base handler runs first, then the changed column is matched against columns looked up by
    ''' name. Case expressions are checked in order, and only the first match runs. Any exception,
    ''' including one caused by a missing column name, is passed to Utilities.ErrorsFromGUI instead
    ''' of escaping the event handler.
    ''' </summary>
    Protected Overrides Sub dgvEditTable_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs)
        Try
            Call MyBase.dgvEditTable_CellValueChanged(sender, e)

            Select Case e.ColumnIndex
                Case DGVEditTable.Columns("Well or Node to Change").Index
                    Call WellOrNodeChanged(e.RowIndex)
                Case DGVEditTable.Columns("New Constraints").Index
                    Call NewConstraintChanged(e.RowIndex)
                Case DGVEditTable.Columns("New Carry Through Fraction").Index
                    Call NewCarryThroughFractionChanged(e.RowIndex)
            End Select

        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Function CurrentlyDisplayedNodeForModification(ByVal rowIndex As Integer) As Node
        Dim xTableName As String = CStr(DGVEditTable.Item("Well or Node to Change", rowIndex).Value)
        Dim xPlannedChange As PlannedChange = CType(DGVEditTable.Item("Planned Change Name", rowIndex).Tag, PlannedChange)
        Dim xModel As Model = xPlannedChange.ParentModel
        Return Nothing
    End Function

    Private Sub WellOrNodeChanged(ByVal RowIndex As Integer)

    End Sub

    ''' <summary>
    ''' CBool turns the checkbox value into True or False, and an empty (Nothing) value counts as
    ''' False. When True, the oil, water and gas carry-through fraction cells are enabled; when
    ''' False, all three are disabled, so these cells follow the checkbox on every change.
    ''' </summary>
    Private Sub NewCarryThroughFractionChanged(ByVal RowIndex As Integer)
        Dim xCol As Integer = DGVEditTable.Columns("New Carry Through Fraction").Index
        With DGVEditTable
            If CBool(DGVEditTable.Item(xCol, RowIndex).Value) Then
                EnableCell(.Columns("Oil Carry Through Fraction").Index, RowIndex)
                EnableCell(.Columns("Water Carry Through Fraction").Index, RowIndex)
                EnableCell(.Columns("Gas Carry Through Fraction").Index, RowIndex)

            Else
                DisableCell(.Columns("Oil Carry Through Fraction").Index, RowIndex)
                DisableCell(.Columns("Water Carry Through Fraction").Index, RowIndex)
                DisableCell(.Columns("Gas Carry Through Fraction").Index, RowIndex)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Follows the same toggle pattern for the seven constraint cells, which are enabled when New
    ''' Constraints is checked and disabled otherwise. Each toggle applies only to the changed row.
    ''' </summary>
    Private Sub NewConstraintChanged(ByVal RowIndex As Integer)
        Dim xCol As Integer = DGVEditTable.Columns("New Constraints").Index
        With DGVEditTable
            If CBool(DGVEditTable.Item(xCol, RowIndex).Value) Then
                EnableCell(.Columns("Max. Oil Rate").Index, RowIndex)
                EnableCell(.Columns("Max. Water Rate").Index, RowIndex)
                EnableCell(.Columns("Max. Liquid Rate").Index, RowIndex)
                EnableCell(.Columns("Max. Total Gas Rate").Index, RowIndex)
                EnableCell(.Columns("Max. LiftGas Rate").Index, RowIndex)
                EnableCell(.Columns("Max. Produced Gas Rate").Index, RowIndex)
                EnableCell(.Columns("Min. Total Gas:Liquid Ratio").Index, RowIndex)
            Else
                DisableCell(.Columns("Max. Oil Rate").Index, RowIndex)
                DisableCell(.Columns("Max. Water Rate").Index, RowIndex)
                DisableCell(.Columns("Max. Liquid Rate").Index, RowIndex)
                DisableCell(.Columns("Max. Total Gas Rate").Index, RowIndex)
                DisableCell(.Columns("Max. LiftGas Rate").Index, RowIndex)
                DisableCell(.Columns("Max. Produced Gas Rate").Index, RowIndex)
                DisableCell(.Columns("Min. Total Gas:Liquid Ratio").Index, RowIndex)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Follows the same toggle pattern, enabling or disabling the New Destination cell based on the
    ''' CBool value of the New Parent Node cell.
    ''' </summary>
    Private Sub NewParentChanged(ByVal RowIndex As Integer)
        Dim xCol As Integer
        xCol = DGVEditTable.Columns("New Parent Node").Index
        With DGVEditTable
            If CBool(DGVEditTable.Item(xCol, RowIndex).Value) Then
                EnableCell(.Columns("New Destination").Index, RowIndex)
            Else
                DisableCell(.Columns("New Destination").Index, RowIndex)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The base class writes the common row data first. The row's Tag carries the
    ''' RecurrentPaymentProperties entity, so the Tag must be set for every row before this runs, or
    ''' the CType throws.
    ''' </summary>
    Protected Overrides Sub WriteRowDataToEntity(ByVal xRow As DataGridViewRow)
        MyBase.WriteRowDataToEntity(xRow)
        Dim xPayment As RecurrentPaymentProperties = CType(xRow.Tag, RecurrentPaymentProperties)

    End Sub

End Class
