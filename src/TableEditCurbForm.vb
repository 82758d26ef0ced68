''' <summary>
''' Provides a grid editor for curbs, built on the data-bound table-edit base for the Curb type.
''' CreateTableSpecificColumns declares the columns in named groups, and InitializeColumns fills the
''' combo-box columns with choices drawn from the parent model. Both look columns up by the same
''' string names, so a rename must be made in both places. The project-group-overriding column is
''' created and filled only when the model's ShowProjectGroupOverridingControlsToUser flag is set.
''' IsCellSupposedToBeReadOnly locks individual cells per row from flags on the row's bound
''' CurbPresentationModel.
''' </summary>
Public Class TableEditCurbForm
    Inherits TableEditFormDataBound

    Public Sub New(Parent_Model As Model)
        MyBase.New(Parent_Model, GetType(Curb), "")
        InitializeComponent()
    End Sub

    Private ReadOnly Property UdfRateConstraintColumnName As String
        Get
            ' Builds the header of the UDFRateConstraint column from the model's UdfName, so a
            ' UdfName of "Sand" gives "Max Sand Rate".
            Return "Max " & ParentModel.UdfName & " Rate"
        End Get
    End Property

    Protected Overrides Sub InitializeColumns()
        ' Only entities with a controllable forecast profile are offered, and no blank entry is
        ' added, unlike the project and activity group lists.
        With CType(DGVEditTable.Columns("EntityForModificationName"), DataGridViewComboBoxColumn)
            Dim EntitiesList = New List(Of String)
            For Each EntityInMod In ParentModel.GetAllEntityInModelWithControllableForecastProfile
                EntitiesList.Add(EntityInMod.Name)
            Next

            .Items.AddRange(EntitiesList.ToArray)
        End With

        With CType(DGVEditTable.Columns("ProjectName"), DataGridViewComboBoxColumn)
            Dim NumProjects As Integer = ParentModel.Projects.Count
            ' A VB array declared with upper bound NumProjects holds NumProjects + 1 slots, so
            ' slot 0 takes a blank choice and project names shift up by one. For example, 3
            ' projects give "", P0, P1, P2. With no projects, only the blank remains, and the
            ' column was created read-only in that case.
            Dim Projects(NumProjects) As String
            Projects(0) = ""
            For i = 1 To NumProjects
                Projects(i) = ParentModel.Projects(i - 1).Name
            Next
            .Items.AddRange(Projects)
        End With

        ' This must test the same flag as CreateTableSpecificColumns. Otherwise the column lookup
        ' returns Nothing, and the With block throws.
        If ParentModel.ShowProjectGroupOverridingControlsToUser Then
            With CType(DGVEditTable.Columns("ProjectGroupOverridingName"), DataGridViewComboBoxColumn)
                .Items.Add("")
                For Each PG In ParentModel.ProjectGroups
                    .Items.Add(PG.Name)
                Next
            End With
        End If

        'Fill combo boxes for Repeat Time Unit
        With CType(DGVEditTable.Columns("RepeatTimeUnit"), DataGridViewComboBoxColumn)
            ' These fixed strings are the only accepted units. A bound value that is not in a
            ' combo column's Items makes the grid raise its DataError event.
            .Items.Add("Year")
            .Items.Add("Month")
            .Items.Add("Day")
        End With

        With CType(DGVEditTable.Columns("Currency"), DataGridViewComboBoxColumn)
            ' Currencies and cash flows are added as the model holds them, with no blank entry, so
            ' these cells cannot be cleared through the list.
            For Each crnstrng In ParentModel.Currencies
                .Items.Add(crnstrng)
            Next
        End With

        With CType(DGVEditTable.Columns("CashFlowName"), DataGridViewComboBoxColumn)
            For Each cstring In ParentModel.CashFlows
                .Items.Add(cstring)
            Next
        End With

        With CType(DGVEditTable.Columns("ActivityGroupName"), DataGridViewComboBoxColumn)
            ' The leading blank lets a curb belong to no activity group.
            .Items.Add("")
            For Each g In ParentModel.ActivityGroups
                .Items.Add(g.Name)
            Next
        End With

        ' The start and end link columns offer the same two choices, so either end of the curb can
        ' tie to either end of the group.
        With CType(DGVEditTable.Columns("ActivityGroupStartLinkText"), DataGridViewComboBoxColumn)
            .Items.Add("Link to Group Start")
            .Items.Add("Link to Group End")
        End With

        With CType(DGVEditTable.Columns("ActivityGroupEndLinkText"), DataGridViewComboBoxColumn)
            .Items.Add("Link to Group Start")
            .Items.Add("Link to Group End")
        End With

    End Sub

    Protected Overrides Function IsCellSupposedToBeReadOnly(rowIndex As Integer, columnIndex As Integer) As Boolean
        ' The cast throws if the row is bound to another type. Only the listed column cases read
        ' PresentationObject; Case Else returns False without touching it.
        Dim PresentationObject As CurbPresentationModel = CType(DGVEditTable.Rows(rowIndex).DataBoundItem, CurbPresentationModel)
        Dim ColumnName = DGVEditTable.Columns(columnIndex).Name
        Select Case ColumnName
            Case "ActivityGroupName"
                Return PresentationObject.IsActivityGroupReadOnly
            Case "ImplementationDate", "TerminationDate"
                Return PresentationObject.AreDatesReadOnly
            ' Cost, currency and cash flow are locked together whenever the curb is part of a work
            ' sequence.
            Case "CostText", "Currency", "CashFlowName"
                Return PresentationObject.IsPartOfWorkSequence
            Case "RepeatEndDate"
                Return PresentationObject.IsRepeatEndDateReadOnly
            Case Else
                Return False
        End Select
    End Function

    Protected Overrides Sub CreateTableSpecificColumns()

        ' Every column added below uses the group held in ColumnGroup at that moment, so the order
        ' of assignments decides grouping. The last argument is True for Approval and Scenario but
        ' False for Curb Name.
        Dim ColumnGroup As String = "Frozen"
        AddColumn("ApprovalStatusString", "Approval", ColumnTypes.Text, ColumnGroup, "", True)
        AddColumn("ScenarioName", "Scenario", ColumnTypes.Text, ColumnGroup, "", True)
        AddColumn("Name", "Curb Name", ColumnTypes.Text, ColumnGroup, "", False)

        ColumnGroup = "Basic Data"
        AddColumn("EntityForModificationName", "Entity Modified", ColumnTypes.ComboBox, ColumnGroup, "", False)
        AddColumn("OmitFromImpactReport", "Omit from Impact Report", ColumnTypes.Check, ColumnGroup, "", False)
        AddColumn("WorkSequenceName", "Work Sequence", ColumnTypes.Text, ColumnGroup, "", True)
        ' The project column's last argument is True exactly when the model has no projects.
        AddColumn("ProjectName", "Project", ColumnTypes.ComboBox, ColumnGroup, "", ParentModel.Projects.Count = 0)
        If ParentModel.ShowProjectGroupOverridingControlsToUser Then
            AddColumn("ProjectGroupOverridingName", "Project Group Overriding", ColumnTypes.ComboBox, ColumnGroup, "", False)
        End If
        AddColumn("InStochasticDurations", "In Stochastic Durations", ColumnTypes.Check, ColumnGroup, "", False)
        AddColumn("ActivityGroupName", "Activity Group", ColumnTypes.ComboBox, ColumnGroup, "", False)
        AddColumn("ActivityGroupStartLinkText", "Activity Group Start Link", ColumnTypes.ComboBox, ColumnGroup, "", False)
        AddColumn("ActivityGroupStartLagText", "Activity Group Start Lag", ColumnTypes.Text, ColumnGroup, "", False)
        AddColumn("ActivityGroupEndLinkText", "Activity Group End Link", ColumnTypes.ComboBox, ColumnGroup, "", False)
        AddColumn("ActivityGroupEndLagText", "Activity Group End Lag", ColumnTypes.Text, ColumnGroup, "", False)
        AddColumn("ImplementationDate", "Implementation Date", ColumnTypes.asDate, ColumnGroup, "", False)
        AddColumn("TerminationDate", "Completion Date", ColumnTypes.asDate, ColumnGroup, "", False)
        ' The cast assumes an asDate column is a DataGridViewCalendarColumn. All three date
        ' columns share FutureApp.StoredDateAndTimeFormat, so they always display alike.
        CType(DGVEditTable.Columns("ImplementationDate"), DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateAndTimeFormat
        CType(DGVEditTable.Columns("TerminationDate"), DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateAndTimeFormat
        ' The fifth argument carries the unit text, here "MM" for cost.
        AddColumn("CostText", "Cost", ColumnTypes.Text, ColumnGroup, "MM", False)
        AddColumn("Currency", "Currency", ColumnTypes.ComboBox, ColumnGroup, "", False)
        AddColumn("CashFlowName", "Cash-Flow", ColumnTypes.ComboBox, ColumnGroup, "", False)
        AddColumn("RepeatIntervalAsString", "Repeat Interval", ColumnTypes.Text, ColumnGroup, "", False)
        AddColumn("RepeatTimeUnit", "Repeat Time Unit", ColumnTypes.ComboBox, ColumnGroup, "", False)
        AddColumn("HasRepeatEndDate", "Repeat Has End Date", ColumnTypes.Check, ColumnGroup, "", False)
        AddColumn("RepeatEndDate", "Repeat End Date", ColumnTypes.asDate, ColumnGroup, "", False)
        CType(DGVEditTable.Columns("RepeatEndDate"), DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateAndTimeFormat

        ColumnGroup = "Constraints"
        AddColumn("MaxWellCount", "Max. Active Well Count", ColumnTypes.Text, ColumnGroup, "", False)
        AddColumn("LossOfUptime", "Loss of Uptime", ColumnTypes.Text, ColumnGroup, "", False)
        ' Liquid-rate constraints share m_UnitLabel.LiqRate, and gas-rate constraints share
        ' m_UnitLabel.GasRate_k.
        AddColumn("OilRateConstraint", "Max. Oil Rate", ColumnTypes.Text, ColumnGroup, m_UnitLabel.LiqRate, False)
        AddColumn("WaterRateConstraint", "Max. Water Rate", ColumnTypes.Text, ColumnGroup, m_UnitLabel.LiqRate, False)
        AddColumn("LiquidRateConstraint", "Max. Liquid Rate", ColumnTypes.Text, ColumnGroup, m_UnitLabel.LiqRate, False)
        AddColumn("TotalGasRateConstraint", "Max. Total Gas Rate", ColumnTypes.Text, ColumnGroup, m_UnitLabel.GasRate_k, False)
        AddColumn("LiftGasRateConstraint", "Max. LiftGas Rate", ColumnTypes.Text, ColumnGroup, m_UnitLabel.GasRate_k, False)
        AddColumn("LiftGasUsedRateConstraint", "Max. LiftGas Used Rate", ColumnTypes.Text, ColumnGroup, m_UnitLabel.GasRate_k, False)
        AddColumn("ProducedGasRateConstraint", "Max. Produced Gas Rate", ColumnTypes.Text, ColumnGroup, m_UnitLabel.GasRate_k, False)
        ' Both the header and the units of this column come from the parent model rather than
        ' m_UnitLabel.
        AddColumn("UDFRateConstraint", UdfRateConstraintColumnName, ColumnTypes.Text, ColumnGroup, ParentModel.UdfRateUnitsString, False)
        AddColumn("InjectionWaterConstraint", "Max. Injection Water Rate", ColumnTypes.Text, ColumnGroup, m_UnitLabel.LiqRate, False)
        ' The last three constraints use ColumnTypes.Number, while the earlier rate constraints
        ' use ColumnTypes.Text.
        AddColumn("InjectionGasConstraint", "Max. Injection Gas Rate", ColumnTypes.Number, ColumnGroup, m_UnitLabel.GasRate_k, False)
        AddColumn("PowerSuppliedConstraint", "Max. Power Supplied", ColumnTypes.Number, ColumnGroup, m_UnitLabel.PowerRate, False)
        AddColumn("GhgConstraint", "Max. Greenhouse Gases Rate", ColumnTypes.Number, ColumnGroup, m_UnitLabel.GhgRate, False)

        ColumnGroup = "Rate Multiplier"
        AddColumn("RateMultiplier", "Rate Multiplier", ColumnTypes.Text, ColumnGroup, "Fraction", False)
        AddColumn("UseRamping", "Apply Ramping", ColumnTypes.Check, ColumnGroup, "", False)

        ' The base implementation runs only after every curb-specific column has been added.
        MyBase.CreateTableSpecificColumns()

    End Sub

End Class
