''' <summary>
''' Configures the table editor for Connector rows, shown to the user as production-injection links.
''' Source node choices come from production networks. End node choices come from every network
''' whose type is not ftProduction. The two filters are exact opposites, so each network's non-base
''' nodes go into exactly one of the lists.
''' </summary>
Public Class TableEditConnectorForm
    Inherits TableEditFormDataBound

    Public Sub New(Parent_Model As Model)
        MyBase.New(Parent_Model, GetType(Connector), "Production-Injection Link")
    End Sub

    Protected Overrides Sub CreateTableSpecificColumns()
        Dim GroupName = "Frozen"
        AddColumn("ScenarioName", "Scenario", FUTURE.TableEditFormDataBound.ColumnTypes.Text, GroupName, "", True)
        AddColumn("Name", "Link Name", FUTURE.TableEditFormDataBound.ColumnTypes.Text, GroupName, "", False)

        GroupName = "Nodes"
        AddColumn("SourceNodeName", "Source Node", FUTURE.TableEditFormDataBound.ColumnTypes.ComboBox, GroupName, "", False)
        AddColumn("EndNodeName", "End Node", FUTURE.TableEditFormDataBound.ColumnTypes.ComboBox, GroupName, "", False)

        GroupName = "Link Type"
        AddColumn("IsPowerSupply", "Transfers Power", FUTURE.TableEditFormDataBound.ColumnTypes.Check, GroupName, "", False)
        AddColumn("IsInjectionSupply", "Transfers Injection Fluid", FUTURE.TableEditFormDataBound.ColumnTypes.Check, GroupName, "", False)
        AddColumn("InjectionFluidType", "Injection Fluid", FUTURE.TableEditFormDataBound.ColumnTypes.Text, GroupName, "", True)

        MyBase.CreateTableSpecificColumns()
    End Sub

    Protected Overrides Sub InitializeColumns()
        ' Only node names are added to the lists, so two nodes with the same name in different
        ' networks show up as duplicate items.
        CType(DGVEditTable.Columns("SourceNodeName"), DataGridViewComboBoxColumn).Items.AddRange(GetAllProductionNodes().Select(Function(n) n.Name).ToArray)
        CType(DGVEditTable.Columns("EndNodeName"), DataGridViewComboBoxColumn).Items.AddRange(GetAllInjectionNodes().Select(Function(n) n.Name).ToArray)
    End Sub

    Private Function GetAllProductionNodes() As List(Of Node)
        Dim AllProductionNodes As New List(Of Node)

        ' Collects the non-base nodes of every production network, in the order the networks are
        ' listed.
        For Each Network In ParentModel.Networks.Where(Function(n) n.NetworkType = FUTURE.Network.NetworkTypeList.ftProduction)
            AllProductionNodes.AddRange(Network.NonBaseNodes)
        Next

        Return AllProductionNodes
    End Function

    Private Function GetAllInjectionNodes() As List(Of Node)
        Dim AllInjectionNodes As New List(Of Node)

        ' Any network type other than ftProduction counts as injection here, so a new network type
        ' would also supply end nodes.
        For Each Network In ParentModel.Networks.Where(Function(n) n.NetworkType <> FUTURE.Network.NetworkTypeList.ftProduction)
            AllInjectionNodes.AddRange(Network.NonBaseNodes)
        Next

        Return AllInjectionNodes
    End Function

End Class
