''' <summary>
''' Sets up the grid editor bound to Reservoir records. CreateTableSpecificColumns defines grouped
''' columns. InitializeColumns then fills combo and browse columns from the parent model and from
''' enum descriptions, and DerivedTableSpecificActionsBeforePopulatingRows refills the entity-name
''' list before rows load. During editing, CellBeginEdit narrows the entity choices to the row's
''' spectre, and IsCellSupposedToBeReadOnly locks the join-point cells according to flags on
''' ReservoirPresentationModel. Because the later methods look columns up by the names given in
''' CreateTableSpecificColumns, those columns must exist before any of the later methods run.
''' </summary>
Public Class TableEditReservoirForm : Inherits TableEditFormDataBound

    Public Sub New(ByVal Parent_Model As Model)
        ' Hands the base class the bound item type, Reservoir, and the table name; every column
        ' and rule below builds on that binding.
        MyBase.New(Parent_Model, GetType(Reservoir), "Reservoir")
    End Sub

    Protected Overrides Sub CreateTableSpecificColumns()
        Dim groupName As String
        ' The final Boolean argument is True only for the Approval and Scenario columns; every
        ' other column passes False.
        groupName = "Frozen"
        ' The first argument becomes the column's name and is the key that InitializeColumns,
        ' CellBeginEdit and IsCellSupposedToBeReadOnly pass to DGVEditTable.Columns, so renaming a
        ' column here means changing those lookups too.
        AddColumn("ApprovalStatusString", "Approval", ColumnTypes.Text, groupName, "", True)
        AddColumn("ScenarioName", "Scenario", ColumnTypes.Text, groupName, "", True)
        AddColumn("Name", "Reservoir Name", ColumnTypes.Text, groupName, "", False)

        groupName = "Basic Data"
        AddColumn("HCField", "Field", ColumnTypes.ComboBox, groupName, "", False)
        AddColumn("ProductionModel", "Production Model", ColumnTypes.ComboBox, groupName, "", False)
        AddColumn("ReservoirPressureSource", "Reservoir Pressure Calculation", ColumnTypes.ComboBox, groupName, "", False)
        ' Unit text for physical quantities comes from m_UnitLabel rather than literals, unlike
        ' the Composition group below.
        AddColumn("ReservesPressureDependency", "Reserves Pressure Dependency", ColumnTypes.Number, groupName, m_UnitLabel.PresDependency, False)

        groupName = "Table Model"
        AddColumn("TableSpectreName", "Name of Spectre", ColumnTypes.BrowseDB, groupName, "", False)
        AddColumn("TableEntityName", "Name of Entity", ColumnTypes.ComboBox, groupName, "", False)
        AddColumn("TableLookUpBy", "Table Look-up By", ColumnTypes.ComboBox, groupName, "", False)
        AddColumn("TableJoinOption", "Join of Table to History", ColumnTypes.ComboBox, groupName, "", False)
        AddColumn("TableJoinSpectreCumValue", "Table Cumulative Value", ColumnTypes.Text, groupName, "", False)
        AddColumn("TableJoinSpectreDate", "Table Join Date", ColumnTypes.asDate, groupName, "", False)
        AddColumn("TableJoinHistoricalCumValue", "Historical Cumulative Value", ColumnTypes.Text, groupName, "", False)
        AddColumn("TableJoinHistoricalDate", "Historical Join Date", ColumnTypes.asDate, groupName, "", False)

        groupName = "Decline Model"
        AddColumn("DeclineEquation", "Decline Curve Type", ColumnTypes.ComboBox, groupName, "", False)
        AddColumn("DeclineTechnicalReserves", "Technical Reserves", ColumnTypes.Number, groupName, m_UnitLabel.LiqVolume, False)
        AddColumn("DeclinePlateauFraction", "Fraction of Reserves in Plateau", ColumnTypes.Fraction, groupName, "", False)
        AddColumn("DeclineInitialBSW", "Initial BSW", ColumnTypes.Fraction, groupName, "", False)
        AddColumn("DeclineParameter_a", "a", ColumnTypes.Number, groupName, "", False)
        AddColumn("DeclineParameter_b", "b", ColumnTypes.Number, groupName, "", False)
        AddColumn("DeclineParameter_c", "c", ColumnTypes.Number, groupName, "", False)
        AddColumn("DeclineArea", "Area", ColumnTypes.Number, groupName, m_UnitLabel.Area, False)

        groupName = "Material Balance"
        AddColumn("MatBalSTOIIP", "STOIIP", ColumnTypes.Number, groupName, m_UnitLabel.LiqVolume, False)
        AddColumn("MatBalGIIP", "GIIP", ColumnTypes.Number, groupName, m_UnitLabel.GasVolume, False)
        AddColumn("MatBalWIIP", "WIIP", ColumnTypes.Number, groupName, m_UnitLabel.LiqVolume, False)
        AddColumn("MatBalReservoirTemperature", "Reservoir Temperature", ColumnTypes.Number, groupName, m_UnitLabel.Temperature, False)
        AddColumn("MatBalInitialResPressure", "Initial Reservoir Pressure", ColumnTypes.Number, groupName, m_UnitLabel.PressureAbs, False)
        AddColumn("MatBalInitialOilFVF", "Initial Oil FVF", ColumnTypes.Number, groupName, m_UnitLabel.LiqToLiqRatio, False)
        AddColumn("MatBalInitialSolutionGOR", "Initial Solution GOR", ColumnTypes.Number, groupName, m_UnitLabel.GasToLiqRatio, False)
        AddColumn("MatBalInitialCGR", "Initial CGR", ColumnTypes.Number, groupName, m_UnitLabel.LiqToGasRatio, False)
        AddColumn("MatBalInitialBubblePointPressure", "Initial Bubble Point Pressure", ColumnTypes.Number, groupName, m_UnitLabel.PressureAbs, False)
        AddColumn("MatBalOilCompressibilityAboveBubblePoint", "Oil Compressibility Above Bubble Point", ColumnTypes.Number, groupName, m_UnitLabel.Compressibility, False)
        AddColumn("MatBalPoreCompressibility", "Pore Compressibility", ColumnTypes.Number, groupName, m_UnitLabel.Compressibility, False)
        AddColumn("MatBalFGLR", "Equilibrium Free Gas:Liquid Ratio", ColumnTypes.Number, groupName, m_UnitLabel.GasToLiqRatio, False)

        groupName = "Objective Function"
        AddColumn("ObjectiveFnOilValue", "Oil Value", ColumnTypes.Number, groupName, m_UnitLabel.perLiqVol, False)
        AddColumn("ObjectiveFnWaterProductionValue", "Water Production Value", ColumnTypes.Number, groupName, m_UnitLabel.perLiqVol, False)
        AddColumn("ObjectiveFnGasProductionValue", "Gas Production Value", ColumnTypes.Number, groupName, m_UnitLabel.perGasVol, False)
        AddColumn("ObjectiveFnWaterInjectionValue", "Water Injection Value", ColumnTypes.Number, groupName, m_UnitLabel.perLiqVol, False)
        AddColumn("ObjectiveFnGasInjectionValue", "Gas Injection Value", ColumnTypes.Number, groupName, m_UnitLabel.perGasVol, False)
        AddColumn("ObjectiveFnLiftGasCost", "Lift Gas Cost", ColumnTypes.Number, groupName, m_UnitLabel.perGasVol, False)

        groupName = "Composition"
        ' Composition units are fixed literal strings. H2S breaks the pattern as a Number measured
        ' in ppm rather than a mole fraction.
        AddColumn("GasComp_C1", "C1", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_C2", "C2", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_C3", "C3", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_C4", "C4", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_C5", "C5", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_C6", "C6", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_C7plus", "C7+", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_C1toC7FromEstimates", "C1 to C7+ from estimates", ColumnTypes.Check, groupName, "", False)
        AddColumn("GasComp_CO2", "CO2", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_N2", "N2", ColumnTypes.Fraction, groupName, "mole fraction", False)
        AddColumn("GasComp_H2S", "H2S", ColumnTypes.Number, groupName, "ppm", False)
        AddColumn("GasComp_SpecificGravity", "Specific Gravity", ColumnTypes.Number, groupName, "relative to air", False)
        AddColumn("OilGravityAtSurface", "Oil Gravity at Surface", ColumnTypes.Number, groupName, m_UnitLabel.OilDensity, False)

        groupName = "Diagram"
        AddColumn("DiagramLeft", "Diagram Left", ColumnTypes.Number, groupName, "", False)
        AddColumn("DiagramTop", "Diagram Top", ColumnTypes.Number, groupName, "", False)
        AddColumn("TextFont", "Font", ColumnTypes.Font, groupName, "", False)
        AddColumn("TextColor", "Text Color", ColumnTypes.ColorList, groupName, "", False)
        AddColumn("TextPosition", "Text Position", ColumnTypes.ComboBox, groupName, "", False)
        AddColumn("ShapeID", "Shape", ColumnTypes.ShapeList, groupName, "", False)
        AddColumn("FillColor", "Fill Color", ColumnTypes.ColorList, groupName, "", False)
        AddColumn("PictogramSize", "Size", ColumnTypes.Number, groupName, "", False)
        ' The base implementation is invoked last, after every reservoir-specific column has been
        ' added.
        MyBase.CreateTableSpecificColumns()
    End Sub
    Protected Overrides Sub InitializeColumns()
        ' CType throws InvalidCastException if the named column was created as anything other than
        ' a combo column, so the ColumnTypes chosen above must match these casts.
        With CType(DGVEditTable.Columns("HCField"), DataGridViewComboBoxColumn)
            ' A single-space entry goes ahead of the field names, giving the list a blank choice;
            ' the names come from ParentModel.HCFields at the time this runs.
            .Items.Add(" ")
            .Items.AddRange(ParentModel.HCFields.Select(Function(h) h.Name).ToArray)
        End With
        With CType(DGVEditTable.Columns("ProductionModel"), DataGridViewComboBoxColumn)
            ' With Sorted off, the items keep the order they are added in; combos that don't set
            ' Sorted here keep whatever the default is.
            .Sorted = False
            .Items.AddRange(New Object() {"Table", "Decline", "None (use well models)"})
        End With
        With CType(DGVEditTable.Columns("ReservoirPressureSource"), DataGridViewComboBoxColumn)
            .Items.AddRange(New Object() {"Material Balance", "Table Lookup"})
        End With
        ' The browse column receives the model database's address and is restricted to opening
        ' spectres.
        CType(DGVEditTable.Columns("TableSpectreName"), DataGridViewTextBoxBrowseColumn).SetDatabaseAddressAndItemType(ParentModel.Database.Address, EvvezoBrowser.TypesToOpen.Spectres)

        CType(DGVEditTable.Columns("TableLookUpBy"), DataGridViewComboBoxColumn).Items.AddRange(New Object() {"Cumulative Oil", "Cumulative Prod Gas", "Date"})
        With CType(DGVEditTable.Columns("TableJoinOption"), DataGridViewComboBoxColumn)
            .Sorted = False
            ' Only the two descriptions, StandardJoin then SpecifyPoints, are offered, and the
            ' displayed strings are the enum descriptions rather than the enum names.
            .Items.AddRange(New Object() {
            EnumDescriptorUtilities.GetEnumDescription(TableFromDbProfile.TableJoinOptions.StandardJoin),
            EnumDescriptorUtilities.GetEnumDescription(TableFromDbProfile.TableJoinOptions.SpecifyPoints)})
        End With

        With CType(DGVEditTable.Columns("DeclineEquation"), DataGridViewComboBoxColumn)
            .Sorted = False
            ' Every DeclineEquation description is listed, in the order the helper returns them.
            .Items.AddRange(EnumDescriptorUtilities.GetEnumDescriptions(Of DeclineModel.DeclineEquation)())
        End With
        With CType(DGVEditTable.Columns("TextPosition"), DataGridViewComboBoxColumn)
            .Sorted = False
            .Items.AddRange(EnumDescriptorUtilities.GetEnumDescriptions(Of DiagramUtilities.TextPositions)())
        End With

    End Sub
    ''' <summary>
    ''' The column-level entity list is cleared and rebuilt each time before rows are populated, so
    ''' names from an earlier load do not pile up.
    ''' </summary>
    Protected Overrides Sub DerivedTableSpecificActionsBeforePopulatingRows()
        With CType(DGVEditTable.Columns("TableEntityName"), DataGridViewComboBoxColumn)
            .Items.Clear()
            .Items.AddRange(GetInitialTableEntityNames().ToArray)
        End With
    End Sub
    ''' <summary>
    ''' Gathers the entity names already referenced by table-driven reservoirs so each existing cell
    ''' value is present in the combo column's items, which a DataGridView combo cell needs for its
    ''' value to be valid. The set starts with "#NA" and the empty string. For example, if two table
    ''' reservoirs both name entity "W1", the HashSet keeps one copy, and the result is "#NA", "",
    ''' "W1".
    ''' </summary>
    Private Function GetInitialTableEntityNames() As HashSet(Of String)
        Dim initialTableEntityNames As New HashSet(Of String)({"#NA", ""})
        For Each res As ReservoirProperties In ScenarioEntitiesCollection.Cast(Of ReservoirProperties)()
            ' Only reservoirs whose production model is Table contribute, and only those whose
            ' TableFromProfile.Run is set; decline and other reservoirs are skipped.
            If res.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                If res.ProductionModel.TableFromProfile.Run IsNot Nothing Then
                    initialTableEntityNames.Add(res.ProductionModel.TableFromProfile.EntityName)
                End If
            End If
        Next
        Return initialTableEntityNames
    End Function
    ''' <summary>
    ''' Lets the base handler decide first and respects its cancellation. For the entity column, it
    ''' then replaces that single cell's items with the keys of the current row's spectre
    ''' EntitiesWithProfiles, so the choices follow the spectre picked in that row.
    ''' </summary>
    Protected Overrides Sub DGVEditTable_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
        Try
            MyBase.DGVEditTable_CellBeginEdit(sender, e)
            If e.Cancel Then Exit Sub
            If e.ColumnIndex = DGVEditTable.Columns("TableEntityName").Index Then
                ' CurrentRow is used as the row being edited; the DirectCast fails if the bound
                ' item is not a ReservoirPresentationModel.
                Dim selectedReservoir = DirectCast(DGVEditTable.CurrentRow.DataBoundItem, ReservoirPresentationModel)
                Dim initialTableSpectre = selectedReservoir.TableSpectre
                ' With no spectre chosen, the cell keeps the column-level list built by
                ' GetInitialTableEntityNames.
                If initialTableSpectre IsNot Nothing Then
                    Dim CBC As DataGridViewComboBoxCell = TryCast(DGVEditTable.CurrentCell, DataGridViewComboBoxCell)
                    ' TryCast yields Nothing when the current cell is not a combo cell, and that
                    ' case is skipped rather than raising an error.
                    If CBC IsNot Nothing Then
                        CBC.Items.Clear()
                        CBC.Items.AddRange(initialTableSpectre.EntitiesWithProfiles.Keys.ToArray)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure in the handler is passed to Utilities.ErrorsFromGUI instead of
            ' propagating out of the grid event.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Read-only state is decided per cell. The join-point columns follow flags on the row's
    ''' presentation model, and every other column returns False from this method.
    ''' </summary>
    Protected Overrides Function IsCellSupposedToBeReadOnly(rowIndex As Integer, columnIndex As Integer) As Boolean
        Dim selectedResPresModel As ReservoirPresentationModel = DirectCast(DGVEditTable.Rows(rowIndex).DataBoundItem, ReservoirPresentationModel)
        Select Case DGVEditTable.Columns(columnIndex).Name
            ' Each cumulative-value and date pair shares one flag, so both cells of a join point
            ' lock or unlock together.
            Case "TableJoinSpectreCumValue", "TableJoinSpectreDate"
                Return selectedResPresModel.IsTableJoinSpectrePointReadOnly
            Case "TableJoinHistoricalCumValue", "TableJoinHistoricalDate"
                Return selectedResPresModel.IsTableJoinHistoricalPointReadOnly
            Case Else
                Return False
        End Select
    End Function

End Class
