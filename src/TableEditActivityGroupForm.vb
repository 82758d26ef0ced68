''' <summary>
''' Configures the data-bound table editor for ActivityGroup rows. CreateTableSpecificColumns adds
''' columns in the Frozen, Implementation, Dates and Costs groups and then calls the base version.
''' InitializeColumns fills the combo box columns from the model. InitializeColumns looks columns up
''' by the names added earlier, so the columns must already exist when it runs. Both methods check
''' ShowProjectGroupOverridingControlsToUser, so the overriding column is filled only when it was
''' created.
''' </summary>
Public Class TableEditActivityGroupForm
    Inherits TableEditFormDataBound

    Public Sub New(Parent_Model As Model)
        MyBase.New(Parent_Model, GetType(ActivityGroup), "Activity Group")
    End Sub

    Protected Overrides Sub CreateTableSpecificColumns()
        Dim GroupName = "Frozen"
        AddColumn("ScenarioName", "Scenario", FUTURE.TableEditFormDataBound.ColumnTypes.Text, GroupName, "", True)
        AddColumn("Name", "Activity Group Name", FUTURE.TableEditFormDataBound.ColumnTypes.Text, GroupName, "", False)

        GroupName = "Implementation"
        ' The last argument is True only when the model has no projects. For Scenario and Work
        ' Sequence the same argument is always True.
        AddColumn("ProjectName", "Project", FUTURE.TableEditFormDataBound.ColumnTypes.ComboBox, GroupName, "", ParentModel.Projects.Any = False)
        If ParentModel.ShowProjectGroupOverridingControlsToUser Then
            AddColumn("ProjectGroupOverridingName", "Project Group Overriding", FUTURE.TableEditFormDataBound.ColumnTypes.ComboBox, GroupName, "", False)
        End If

        AddColumn("WorkSequenceName", "Work Sequence", FUTURE.TableEditFormDataBound.ColumnTypes.Text, GroupName, "", True)

        GroupName = "Dates"
        AddColumn("ImplementationDate", "Implementation Date", FUTURE.TableEditFormDataBound.ColumnTypes.asDate, GroupName, "", False)
        AddColumn("TerminationDate", "Completion Date", FUTURE.TableEditFormDataBound.ColumnTypes.asDate, GroupName, "", False)

        ' The cast depends on asDate columns being created as DataGridViewCalendarColumn; any
        ' other column type makes it throw.
        CType(DGVEditTable.Columns("ImplementationDate"), FUTURE.DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateAndTimeFormat
        CType(DGVEditTable.Columns("TerminationDate"), FUTURE.DataGridViewCalendarColumn).CustomFormatString = FutureApp.StoredDateAndTimeFormat

        GroupName = "Costs"
        AddColumn("Currency", "Currency", FUTURE.TableEditFormDataBound.ColumnTypes.ComboBox, GroupName, "", False)
        AddColumn("CostText", "Cost", FUTURE.TableEditFormDataBound.ColumnTypes.Text, GroupName, "MM", False)
        AddColumn("CashFlowName", "Cash-Flow", FUTURE.TableEditFormDataBound.ColumnTypes.ComboBox, GroupName, "", False)

        MyBase.CreateTableSpecificColumns()
    End Sub

    Protected Overrides Sub InitializeColumns()
        Dim ProjectList As List(Of String) = (From item In ParentModel.Projects Select item.Name).ToList()
        ' Adds an empty string at the front so a blank value is one of the choices. For example,
        ' projects A and B give the items "", A, B.
        ProjectList.Insert(0, "")
        CType(DGVEditTable.Columns("ProjectName"), DataGridViewComboBoxColumn).Items.AddRange(ProjectList.ToArray())

        If ParentModel.ShowProjectGroupOverridingControlsToUser Then
            Dim ProjectGroupList As List(Of String) = (From item In ParentModel.ProjectGroups Select item.Name).ToList()
            ProjectGroupList.Insert(0, "")
            CType(DGVEditTable.Columns("ProjectGroupOverridingName"), DataGridViewComboBoxColumn).Items.AddRange(ProjectGroupList.ToArray())
        End If

        ' Currencies and cash flows get no blank entry, so their combo boxes offer only values
        ' that already exist in the model.
        CType(DGVEditTable.Columns("Currency"), DataGridViewComboBoxColumn).Items.AddRange(ParentModel.Currencies.ToArray())

        CType(DGVEditTable.Columns("CashFlowName"), DataGridViewComboBoxColumn).Items.AddRange(ParentModel.CashFlows.ToArray())

    End Sub

End Class
