''' <summary>
''' Sets up a data-bound grid editor for WorkSequence records under the title "Work Sequence".
''' Columns are added in Frozen, Dates and Costs groups before the base class adds its own. The
''' combo columns are filled later from the parent model's currencies and cash flows.
''' </summary>
Public Class TableEditWorkSequenceForm
    Inherits TableEditFormDataBound

    Public Sub New(ByVal Parent_Model As Model)
        MyBase.New(Parent_Model, GetType(WorkSequence), "Work Sequence")
    End Sub

    ' Based on table being edited create its specific editing columns:
    Protected Overrides Sub CreateTableSpecificColumns()
        ' g holds the current group name and is reassigned before each block, so every AddColumn
        ' call joins the most recent group.
        Dim g As String = "Frozen"
        AddColumn("ScenarioName", "Scenario", ColumnTypes.Text, g, "", True)
        AddColumn("Name", "Activity Group Name", ColumnTypes.Text, g, "", False)
        g = "Dates"
        AddColumn("StartDate", "Start Date", ColumnTypes.asDate, g, "", False)
        AddColumn("LastCompletionDate", "Last Completion Date", ColumnTypes.asDate, g, "", True)

        ' DirectCast throws unless the asDate columns are DataGridViewCalendarColumn instances.
        DirectCast(DGVEditTable.Columns("StartDate"), DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateFormat
        DirectCast(DGVEditTable.Columns("LastCompletionDate"), DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateFormat


        g = "Costs"
        AddColumn("Currency", "Currency", ColumnTypes.ComboBox, g, "", False)
        AddColumn("CashFlowName", "Cash-Flow", ColumnTypes.ComboBox, g, "", False)
        AddColumn("CostPerDayMMString", "Cost per day", ColumnTypes.Text, g, "MM", False)
        AddColumn("TotalCostMMString", "Total Cost", ColumnTypes.Text, g, "MM", True)
        MyBase.CreateTableSpecificColumns()
    End Sub

    Protected Overrides Sub InitializeColumns()
        ' AddRange appends, so calling this twice would list each currency and cash flow twice.
        DirectCast(DGVEditTable.Columns("Currency"), DataGridViewComboBoxColumn).Items.AddRange(ParentModel.Currencies.ToArray)
        DirectCast(DGVEditTable.Columns("CashFlowName"), DataGridViewComboBoxColumn).Items.AddRange(ParentModel.CashFlows.ToArray)
    End Sub

End Class
