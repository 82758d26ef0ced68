''' <summary>
''' Defines the table editor for networks, passing the base form the model, the Network type and the
''' label "Network". CreateTableSpecificColumns adds a frozen group and a basic data group, then
''' runs the base version. InitializeColumns gives the two combo box columns fixed choice lists and
''' finds those columns by the names used in AddColumn, so the names must stay in step.
''' </summary>
Public Class TableEditNetworkForm
    Inherits TableEditFormDataBound

    '*********************************************************************************************
    '*                                      CLASSMETHODS                                         *
    '*********************************************************************************************

    '*******************************************
    '*            PUBLIC CLASSMETHODS          *
    '*******************************************

    Public Sub New(Parent_Model As Model)
        'Pass the type and name to the inherited form
        MyBase.New(Parent_Model, GetType(Network), "Network")
    End Sub

    '*******************************************
    '*        PROTECTED CLASSMETHODS           *
    '*******************************************

    Protected Overrides Sub CreateTableSpecificColumns()
        Dim columnGroup As String = "Frozen"
        AddColumn("ApprovalStatusString", "Approval", ColumnTypes.Text, columnGroup, "", True)
        AddColumn("ScenarioName", "Scenario", ColumnTypes.Text, columnGroup, "", True)
        AddColumn("Name", "Network Name", ColumnTypes.Text, columnGroup, "", False)

        columnGroup = "Basic Data"
        AddColumn("NetworkType", "Network Type", ColumnTypes.ComboBox, columnGroup, "", False)
        ' Boundary pressure uses the absolute pressure unit label rather than the plain pressure
        ' label.
        AddColumn("BoundaryPressure", "Boundary Pressure", ColumnTypes.Number, columnGroup, m_UnitLabel.PressureAbs, False)
        AddColumn("LineDisplayOption", "Line Display on Map", ColumnTypes.ComboBox, columnGroup, "", False)

        MyBase.CreateTableSpecificColumns()
    End Sub

    Protected Overrides Sub InitializeColumns()
        ' The network types are literal strings rather than values read from ParentModel, so a
        ' stored value must match one of them exactly.
        DirectCast(DGVEditTable.Columns("NetworkType"), DataGridViewComboBoxColumn).Items.AddRange("Production",
                                                                                                     "Water Injection",
                                                                                                     "Gas Injection")

        DirectCast(DGVEditTable.Columns("LineDisplayOption"), DataGridViewComboBoxColumn).Items.AddRange("Straight",
                                                                                                         "Squared")
    End Sub
End Class
