''' <summary>
''' Defines the table editor for inter-tank flows, handing the base form the model, the
''' InterTankFlow type and the label "Inter-tank Flow". CreateTableSpecificColumns declares the
''' columns by property name in named display groups and then runs the base version.
''' InitializeColumns fills the choice lists of the three combo box columns, looking them up by the
''' names passed to AddColumn. Those columns must already exist as combo box columns when it runs,
''' so renaming a column in one method requires the same change in the other.
''' </summary>
Public Class TableEditInterTankFlowForm
    Inherits TableEditFormDataBound

    '*********************************************************************************************
    '*                                      CLASSMETHODS                                         *
    '*********************************************************************************************

    '*******************************************
    '*            PUBLIC CLASSMETHODS          *
    '*******************************************

    Public Sub New(Parent_Model As Model)
        'Pass the type and name to the inherited form
        MyBase.New(Parent_Model, GetType(InterTankFlow), "Inter-tank Flow")
    End Sub

    '*******************************************
    '*           PROTECTED CLASSMETHODS        *
    '*******************************************

    Protected Overrides Sub CreateTableSpecificColumns()
        Dim columnGroup As String = "Frozen"
        AddColumn("ApprovalStatusString", "Approval", ColumnTypes.Text, columnGroup, "", True)
        AddColumn("ScenarioName", "Scenario", ColumnTypes.Text, columnGroup, "", True)
        AddColumn("Name", "Flow Name", ColumnTypes.Text, columnGroup, "", False)

        columnGroup = "Basic Data"
        AddColumn("SourceReservoirName", "Source Reservoir", ColumnTypes.ComboBox, columnGroup, "", False)
        AddColumn("EndReservoirName", "End Reservoir", ColumnTypes.ComboBox, columnGroup, "", False)

        columnGroup = "Hydrostatic Pressure"
        AddColumn("CalculationStartPoint", "Calculation Start", ColumnTypes.ComboBox, columnGroup, "", False)
        ' The pressure drop uses the model's pressure unit label. The oil and water flow indices
        ' below share the liquid productivity index label, while gas uses its own.
        AddColumn("HydrostaticPressureDrop", "Hydrostatic Pressure Drop", ColumnTypes.Number, columnGroup, m_UnitLabel.Pressure, False)

        columnGroup = "Flow Indices"
        AddColumn("OilFlowIndex", "Oil Flow Index", ColumnTypes.Number, columnGroup, m_UnitLabel.LiquidProductivityIndex, False)
        AddColumn("GasFlowIndex", "Gas Flow Index", ColumnTypes.Number, columnGroup, m_UnitLabel.GasProductivityIndex, False)
        AddColumn("WaterFlowIndex", "Water Flow Index", ColumnTypes.Number, columnGroup, m_UnitLabel.LiquidProductivityIndex, False)

        ' The base version runs only after this table's own columns have been added.
        MyBase.CreateTableSpecificColumns()
    End Sub

    Protected Overrides Sub InitializeColumns()
        'Initialize the reservoir selection 
        Dim reservoirNames = (From reservoir As Reservoir In ParentModel.Reservoirs
            Select reservoir.Name).ToArray
        'And add the list of elements to the form and also the columns of type ComboBox
        DirectCast(DGVEditTable.Columns("SourceReservoirName"), DataGridViewComboBoxColumn).Items.AddRange(reservoirNames)
        ' Both reservoir columns get the same array, built in the order of ParentModel.Reservoirs,
        ' so the source and end columns offer identical choices. With no reservoirs, both lists
        ' stay empty.
        DirectCast(DGVEditTable.Columns("EndReservoirName"), DataGridViewComboBoxColumn).Items.AddRange(reservoirNames)

        'The definition of these elements are in CTEnumerations
        DirectCast(DGVEditTable.Columns("CalculationStartPoint"), DataGridViewComboBoxColumn).Items.AddRange("From Initial Equilibrium",
                                                                                                             "From Prediction Start")
    End Sub
End Class
