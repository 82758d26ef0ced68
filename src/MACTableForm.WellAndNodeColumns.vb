' Builds the column layout of the well and node grids and fills one well row with starting
' cumulatives, last history and per-scenario starting values. CreateColumns picks a builder by the
' grid's name. CreateWellsColumns and CreateNodesColumns size the grid, place categorisation
' columns first, then fixed columns, then one block of columns per scenario, and keep each column
' in a field or per-scenario array. RefreshRowReservesAndCumsAtStart writes cells through those
' fields and arrays, so the wells columns must exist before a row is refreshed and must be rebuilt
' when scenarios or categorisations change.
Partial Friend Class MACTableForm
    Inherits ModelViewControl

#Region "Re-creation of the MAC DGVs, when the model changes Tyhe fields, etc."

    ''' <summary>
    ''' Fills one wells-grid row from the Well in its Tag. Each cell is written only when its value
    ''' differs, so unchanged cells are not reset. Rows from any other grid are ignored. For a
    ''' non-production network the same columns show injected water and gas instead of oil and
    ''' produced gas.
    ''' </summary>
    Private Sub RefreshRowReservesAndCumsAtStart(ByVal RowToRefresh As DataGridViewRow)
        ' Nothing is refreshed while the model is absent or closing, or when the model runs
        ' without GUIs.
        If ParentModel Is Nothing OrElse ParentModel.IsClosing Or ParentModel.UseGUIs = False Then Return
        ' While refreshes are suspended, the calling thread waits one second and checks once more.
        ' If the flag is still set, the row is left as it is.
        If SuspendRefresh Then
            System.Threading.Thread.Sleep(1000)
            If SuspendRefresh Then Exit Sub
        End If

        ' Only rows of the wells grid carry a Well in their Tag. The cast below depends on this.
        If RowToRefresh.DataGridView Is WellsDGV Then

            Dim WellProps As Well = CType(RowToRefresh.Tag, Well)

            ' True only for production networks. Every other network type takes the injection
            ' branches below.
            Dim ShowOilIsCorrect As Boolean = (WellProps.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction)
            ' Never assigned, so it stays 0 and always selects the first entry of the history
            ' profile's rate and date series.
            Dim ZeroVal As Integer
            Dim DblVal As Double
            With RowToRefresh
                If ShowOilIsCorrect Then
                    ' The cumulative is divided by 1,000,000 before unit conversion. For example,
                    ' 2,500,000 becomes 2.5 before ConvertFromFieldToGuiUnitsDbl is applied.
                    DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellProps.CumOilAtPredStart / 1000000, PhysicalQuantityList.ftLiquidCumulative, 1, 1) 'convert from sm3 to GUI liq volume and start from zero
                Else
                    DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellProps.CumWaterInjAtPredStart / 1000000, PhysicalQuantityList.ftLiquidCumulative, 1, 1) 'convert from sm3 to GUI liq volume and start from zero
                End If
                ' The Nothing check comes first because a freshly created cell has no value to
                ' compare.
                If .Cells(m_CumOilClm.Index).Value Is Nothing OrElse CType(.Cells(m_CumOilClm.Index).Value, Double) <> DblVal Then .Cells(m_CumOilClm.Index).Value = DblVal

                If ShowOilIsCorrect Then
                    DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellProps.CumProdGasAtPredStart, PhysicalQuantityList.ftGasCumulative, 1 / 1000000000, 1 / 1000000) 'sm3 -> GUI reservoir Gas volume
                Else
                    DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellProps.CumGasInjAtPredStart, PhysicalQuantityList.ftGasCumulative, 1 / 1000000000, 1 / 1000000) 'sm3 -> GUI reservoir Gas volume
                End If
                If .Cells(m_CumGasClm.Index).Value Is Nothing OrElse CType(.Cells(m_CumGasClm.Index).Value, Double) <> DblVal Then .Cells(m_CumGasClm.Index).Value = DblVal

                ' This profile feeds the three history cells. With no data they are blanked, so
                ' stale history from an earlier refresh does not remain.
                Dim History As DatabaseProductionProfile = WellProps.LastHistoricalPriorToStart

                If History.NoDataFound Then
                    .Cells(m_HistOilRateClm.Index).Value = Nothing
                    .Cells(m_HistGasRateClm.Index).Value = Nothing
                    .Cells(m_DateOfLastHistClm.Index).Value = Nothing
                Else
                    If ShowOilIsCorrect Then
                        DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(History.Oil.RatePerProductionDay(ZeroVal), PhysicalQuantityList.ftLiquidRate, 1, 1)
                    Else
                        DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(History.InjectionWater.RatePerProductionDay(ZeroVal), PhysicalQuantityList.ftLiquidRate, 1, 1)
                    End If
                    If .Cells(m_HistOilRateClm.Index).Value Is Nothing OrElse CType(.Cells(m_HistOilRateClm.Index).Value, Double) <> DblVal Then .Cells(m_HistOilRateClm.Index).Value = DblVal

                    If ShowOilIsCorrect Then
                        DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(History.ProdGas.RatePerProductionDay(ZeroVal), PhysicalQuantityList.ftGasRate, 1 / 1000, 1)
                    Else
                        DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(History.InjectionGas.RatePerProductionDay(ZeroVal), PhysicalQuantityList.ftGasRate, 1 / 1000, 1)
                    End If
                    If .Cells(m_HistGasRateClm.Index).Value Is Nothing OrElse CType(.Cells(m_HistGasRateClm.Index).Value, Double) <> DblVal Then .Cells(m_HistGasRateClm.Index).Value = DblVal
                    ' The date is set without a comparison, unlike the rate cells above.
                    .Cells(m_DateOfLastHistClm.Index).Value = History.Dates(ZeroVal)
                End If

                Dim WellPropsThisScenario As WellProperties
                ' One pass per run scenario. ScenNum indexes both the model's scenario list and
                ' the per-scenario column arrays built by CreateWellsColumns, so these arrays must
                ' cover every run scenario.
                For ScenNum As Integer = 0 To m_NumberOfRunScenarios - 1
                    ' The Well's indexer returns this scenario's properties, which are cast to
                    ' WellProperties.
                    WellPropsThisScenario = CType(WellProps(ParentModel.Scenarios(ScenNum)), WellProperties)

                    Dim Color As Color
                    Dim Remark As String
                    ' Rows controlled by production-model rates are drawn black with no tooltip.
                    ' All others are grey with a tooltip. Only the four numeric cells below take
                    ' this styling; the date and autofit cells do not.
                    If WellPropsThisScenario.PrimaryControlIsProdModelRates Then
                        Color = Color.Black
                        Remark = ""
                    Else
                        Color = Color.Gray 'set the color to gray and the tool tip to a string for cells in the table that relate to a producer that currently is on pressure control (on an injector ....). QOF.
                        Remark = "Under pressure control (so may differ)"
                    End If

                    Dim CurrentCell As DataGridViewCell

                    ' Any failure while computing a value leaves NaN, so one bad scenario does not
                    ' stop the rest of the row. Injection rows always get NaN for the
                    ' remaining-oil and remaining-gas columns.
                    Try
                        If ShowOilIsCorrect Then
                            DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellPropsThisScenario.CumOilAtPredStart() / 1000000, PhysicalQuantityList.ftLiquidCumulative, 1, 1) 'convert from sm3 to GUI liq volume
                        Else
                            DblVal = Double.NaN
                        End If
                    Catch Ex As Exception
                        DblVal = Double.NaN
                    End Try

                    CurrentCell = .Cells(m_OilRemainingClms(ScenNum).Index)
                    ' NaN needs its own branch because NaN <> NaN is always true, so the plain
                    ' comparison would rewrite a NaN cell on every refresh. An empty cell converts
                    ' to 0, which is not NaN, so it still receives NaN.
                    If Double.IsNaN(DblVal) Then
                        If Not Double.IsNaN(CType(CurrentCell.Value, Double)) Then CurrentCell.Value = Double.NaN
                    Else
                        If CurrentCell.Value Is Nothing OrElse CType(CurrentCell.Value, Double) <> DblVal Then CurrentCell.Value = DblVal
                    End If
                    CurrentCell.Style.ForeColor = Color
                    CurrentCell.ToolTipText = Remark

                    ' Remaining gas is divided by 1,000,000 before conversion, just as remaining
                    ' oil is.
                    Try
                        If ShowOilIsCorrect Then
                            DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellPropsThisScenario.ProducedGasTechnicalReservesAtPredictionStart(True) / 1000000, PhysicalQuantityList.ftGasCumulative, 1 / 1000, 1) 'convert from sm3 to GUI reservoir Gas volume
                        Else
                            DblVal = Double.NaN
                        End If
                    Catch Ex As Exception
                        DblVal = Double.NaN
                    End Try

                    CurrentCell = .Cells(m_GasRemainingClms(ScenNum).Index)
                    If Double.IsNaN(DblVal) Then
                        If Not Double.IsNaN(CType(CurrentCell.Value, Double)) Then CurrentCell.Value = Double.NaN
                    Else
                        If CurrentCell.Value Is Nothing OrElse CType(CurrentCell.Value, Double) <> DblVal Then CurrentCell.Value = DblVal
                    End If
                    CurrentCell.Style.ForeColor = Color
                    CurrentCell.ToolTipText = Remark

                    ' Starting rates fall back to NaN on any exception, just like the remaining
                    ' volumes.
                    Try
                        If ShowOilIsCorrect Then
                            DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellPropsThisScenario.PotentialOilRateAtPredictionStart, PhysicalQuantityList.ftLiquidRate, 1, 1)
                        Else
                            DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellPropsThisScenario.PotentialInjectionWaterRateAtPredictionStart, PhysicalQuantityList.ftLiquidRate, 1, 1)
                        End If
                    Catch Ex As Exception
                        DblVal = Double.NaN
                    End Try

                    CurrentCell = .Cells(m_StartingOilRateClms(ScenNum).Index)
                    If Double.IsNaN(DblVal) Then
                        If Not Double.IsNaN(CType(CurrentCell.Value, Double)) Then CurrentCell.Value = Double.NaN
                    Else
                        If CurrentCell.Value Is Nothing OrElse CType(CurrentCell.Value, Double) <> DblVal Then CurrentCell.Value = DblVal
                    End If
                    CurrentCell.Style.ForeColor = Color
                    CurrentCell.ToolTipText = Remark

                    Try
                        If ShowOilIsCorrect Then
                            DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellPropsThisScenario.PotentialGasRateAtPredictionStart, PhysicalQuantityList.ftGasRate, 1 / 1000, 1)
                        Else
                            DblVal = ParentModel.ConvertFromFieldToGuiUnitsDbl(WellPropsThisScenario.PotentialInjectionGasRateAtPredictionStart, PhysicalQuantityList.ftGasRate, 1 / 1000, 1)
                        End If
                    Catch Ex As Exception
                        DblVal = Double.NaN
                    End Try

                    CurrentCell = .Cells(m_StartingGasRateClms(ScenNum).Index)
                    If Double.IsNaN(DblVal) Then
                        If Not Double.IsNaN(CType(CurrentCell.Value, Double)) Then CurrentCell.Value = Double.NaN
                    Else
                        If CurrentCell.Value Is Nothing OrElse CType(CurrentCell.Value, Double) <> DblVal Then CurrentCell.Value = DblVal
                    End If
                    CurrentCell.Style.ForeColor = Color
                    CurrentCell.ToolTipText = Remark

                    ' The start-date column is filled from the scenario's TerminationDate. Dates
                    ' are compared with CDate because the column's value type is Date.
                    Dim StartDate As Date = WellPropsThisScenario.TerminationDate
                    CurrentCell = .Cells(m_StartDateClms(ScenNum).Index)
                    If CurrentCell.Value Is Nothing OrElse CDate(CurrentCell.Value) <> StartDate Then CurrentCell.Value = StartDate

                    ' The status is N/A for wells without a decline model, NO when decline is used
                    ' without autofit, and FAILED or YES from the autofit result.
                    Dim AutofitStatus As String
                    If WellPropsThisScenario.ProductionModel.UsingDecline Then
                        If WellPropsThisScenario.ProductionModel.UsesAutoFit Then
                            If WellPropsThisScenario.ProductionModel.AutoFitFailed Then
                                AutofitStatus = "FAILED"
                            Else
                                AutofitStatus = "YES"
                            End If
                        Else
                            AutofitStatus = "NO"
                        End If
                    Else
                        AutofitStatus = "N/A"
                    End If
                    CurrentCell = .Cells(m_AutofitClms(ScenNum).Index)
                    ' Compared as strings, because the autofit columns hold text, not numbers.
                    If CurrentCell.Value Is Nothing OrElse CType(CurrentCell.Value, String) <> AutofitStatus Then CurrentCell.Value = AutofitStatus
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' Dispatches by grid name. A grid whose name matches none of the three cases gets no columns.
    ''' </summary>
    Private Sub CreateColumns(ByVal DGVToRefresh As EvvezoDataGridView)
        With DGVToRefresh
            Select Case .Name
                Case WellsDGV.Name : CreateWellsColumns()
                Case NodesDGV.Name : CreateNodesColumns()
                Case ModificationsDGV.Name : CreateModificationsColumns()
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Clears the column filters, resizes the grid and assigns every column field. The resulting
    ''' layout is categorisation columns, fixed well columns, six scenario blocks and Remarks last.
    ''' For example, with 3 categorisations, project groups on and 2 scenarios there are 3+13+12 =
    ''' 28 columns: categorisations at 0–2, fixed at 3–14, scenario blocks at 15–26 and Remarks at
    ''' 27.
    ''' </summary>
    Public Sub CreateWellsColumns()
        Dim W_dgv As EvvezoDataGridView = WellsDGV
        W_dgv.DeleteColumnFilters()

        Dim NumberOfBasicClms As Integer
        ' The optional Project Group column is the only difference between the 13 and 12 fixed
        ' columns. Both counts include Remarks.
        If ParentModel.UseProjectGroups Then
            NumberOfBasicClms = 13
        Else
            NumberOfBasicClms = 12
        End If

        Dim NumberOfCatgorisationClms As Integer = ParentModel.NumberOfCategorisationsInWellApprovalManager

        Dim NumberOfCumsAndParmClmsPerScenario As Integer = 6

        ' The grid is sized from m_NumberOfRunScenarios, while the loops below place one column
        ' per entry in ParentModel.Scenarios. The two counts must agree, or Columns(ColNumber)
        ' runs past the grid or leaves trailing columns unassigned.
        Dim NumberOfClmns As Integer = NumberOfCatgorisationClms + NumberOfBasicClms + NumberOfCumsAndParmClmsPerScenario * m_NumberOfRunScenarios
        W_dgv.ColumnCount = NumberOfClmns

        ' Starts at -1 because each column assignment increments it before use.
        Dim ColNumber As Integer = -1
        ' Every categorisation first loses its column reference. Only those marked for the
        ' approval manager get one back, so removed categorisations no longer point at a column of
        ' the rebuilt grid.
        For Each cat As Categorisation In ParentModel.Categorisations
            cat.ColumnInWellApprovalManager = Nothing
            If cat.IsInApprovalManager Then
                ColNumber += 1
                cat.ColumnInWellApprovalManager = W_dgv.Columns(ColNumber)
                With cat.ColumnInWellApprovalManager
                    .HeaderText = cat.Name
                    .DividerWidth = 0
                    .Name = cat.Name
                    ' Each categorisation column gets a FilterForDgvOnColumn bound to it, as the
                    ' filterable fixed columns do.
                    Dim Possible As New FilterForDgvOnColumn(cat.ColumnInWellApprovalManager)
                End With
            End If
        Next

        ' Each fixed column keeps its header as its Name, so the grid can find it by header text.
        ColNumber += 1 : m_FieldClm = W_dgv.Columns(ColNumber) : With m_FieldClm : .HeaderText = "Field" : .Name = .HeaderText : Dim Possible As New FilterForDgvOnColumn(m_FieldClm) : End With
        ColNumber += 1 : m_ReservoirClm = W_dgv.Columns(ColNumber) : With m_ReservoirClm : .HeaderText = "Reservoir" : .Name = .HeaderText : Dim Possible As New FilterForDgvOnColumn(m_ReservoirClm) : End With
        ColNumber += 1 : m_W_NodeClm = W_dgv.Columns(ColNumber) : With m_W_NodeClm : .HeaderText = "Node" : .Name = .HeaderText : Dim Possible As New FilterForDgvOnColumn(m_W_NodeClm) : End With
        ' A divider of 2 closes a visual group, here the identifying columns. Other columns in a
        ' group use 0.
        ColNumber += 1 : m_WellClm = W_dgv.Columns(ColNumber) : With m_WellClm : .HeaderText = "Well Element" : .Name = .HeaderText : .DividerWidth = 2 : Dim Possible As New FilterForDgvOnColumn(m_WellClm) : End With
        ColNumber += 1 : m_W_ActivityGpClm = W_dgv.Columns(ColNumber) : With m_W_ActivityGpClm : .HeaderText = "Activity Group" : .Name = .HeaderText : Dim Possible As New FilterForDgvOnColumn(m_W_ActivityGpClm) : End With
        ColNumber += 1 : m_W_ProjectClm = W_dgv.Columns(ColNumber) : With m_W_ProjectClm : .HeaderText = "Project" : .Name = .HeaderText : Dim Possible As New FilterForDgvOnColumn(m_W_ProjectClm) : End With
        If ParentModel.UseProjectGroups Then
            ' When Project Group follows Project, the thick divider moves to Project Group and
            ' Project's divider is reset to 0.
            ColNumber += 1 : m_W_ProjectGroupClm = W_dgv.Columns(ColNumber) : With m_W_ProjectGroupClm : .HeaderText = "Project Group" : .Name = .HeaderText : .DividerWidth = 2 : m_W_ProjectClm.DividerWidth = 0 : Dim Possible As New FilterForDgvOnColumn(m_W_ProjectGroupClm) : End With
        Else
            ' Cleared so that code checking this field can tell the column is absent when project
            ' groups are off.
            m_W_ProjectGroupClm = Nothing
            m_W_ProjectClm.DividerWidth = 2
        End If

        ' The next two columns hold the starting cumulatives that RefreshRowReservesAndCumsAtStart
        ' writes to four decimals. The three after them hold last-history rates to two decimals
        ' and the history date.
        ColNumber += 1 : m_CumOilClm = W_dgv.Columns(ColNumber) : With m_CumOilClm : .HeaderText = "Oil/InjWater" : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "N4" : .ValueType = GetType(Double) : End With
        ColNumber += 1 : m_CumGasClm = W_dgv.Columns(ColNumber) : With m_CumGasClm : .HeaderText = "Gas/InjGas" : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 2 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "N4" : .ValueType = GetType(Double) : End With
        ColNumber += 1 : m_HistOilRateClm = W_dgv.Columns(ColNumber) : With m_HistOilRateClm : .HeaderText = "Oil/InjWater" : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "N2" : .ValueType = GetType(Double) : End With
        ColNumber += 1 : m_HistGasRateClm = W_dgv.Columns(ColNumber) : With m_HistGasRateClm : .HeaderText = "Gas/InjGas" : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "N2" : .ValueType = GetType(Double) : End With
        ColNumber += 1 : m_DateOfLastHistClm = W_dgv.Columns(ColNumber) : With m_DateOfLastHistClm : .HeaderText = "Date" : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 2 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = FutureApp.StoredDateFormat : .ValueType = GetType(Date) : End With

        ' The per-scenario arrays are sized from the model's current scenario list. ReDim without
        ' Preserve discards the columns of any earlier layout.
        Dim MaxScenIndex As Integer = ParentModel.Scenarios.Count - 1

        ReDim m_OilRemainingClms(MaxScenIndex)
        ReDim m_GasRemainingClms(MaxScenIndex)
        ReDim m_StartingOilRateClms(MaxScenIndex)
        ReDim m_StartingGasRateClms(MaxScenIndex)
        ReDim m_StartDateClms(MaxScenIndex)
        ReDim m_AutofitClms(MaxScenIndex)

        For Scen As Integer = 0 To MaxScenIndex
            ' Each per-scenario column is headed by its scenario name and is registered with the
            ' scenario it shows through FilterAndScenarioForThisColumn.
            ColNumber += 1 : m_OilRemainingClms(Scen) = W_dgv.Columns(ColNumber) : With m_OilRemainingClms(Scen) : .HeaderText = ParentModel.Scenarios(Scen).ScenarioName : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "N4" : .ValueType = GetType(Double) : End With : EvvezoDataGridView.FilterAndScenarioForThisColumn(m_OilRemainingClms(Scen)).Scenario = ParentModel.Scenarios(Scen)
        Next
        ' Only the last scenario's column gets the thick divider, which closes the whole
        ' oil-remaining block.
        m_OilRemainingClms(MaxScenIndex).DividerWidth = 2

        For Scen As Integer = 0 To MaxScenIndex
            ColNumber += 1 : m_GasRemainingClms(Scen) = W_dgv.Columns(ColNumber) : With m_GasRemainingClms(Scen) : .HeaderText = ParentModel.Scenarios(Scen).ScenarioName : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "N4" : .ValueType = GetType(Double) : End With : EvvezoDataGridView.FilterAndScenarioForThisColumn(m_GasRemainingClms(Scen)).Scenario = ParentModel.Scenarios(Scen)
        Next
        m_GasRemainingClms(MaxScenIndex).DividerWidth = 2

        For Scen As Integer = 0 To MaxScenIndex
            ' Starting-rate columns show two decimals, while the remaining-volume blocks above
            ' show four.
            ColNumber += 1 : m_StartingOilRateClms(Scen) = W_dgv.Columns(ColNumber) : With m_StartingOilRateClms(Scen) : .HeaderText = ParentModel.Scenarios(Scen).ScenarioName : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "N2" : .ValueType = GetType(Double) : End With : EvvezoDataGridView.FilterAndScenarioForThisColumn(m_StartingOilRateClms(Scen)).Scenario = ParentModel.Scenarios(Scen)
        Next
        m_StartingOilRateClms(MaxScenIndex).DividerWidth = 2

        For Scen As Integer = 0 To MaxScenIndex
            ColNumber += 1 : m_StartingGasRateClms(Scen) = W_dgv.Columns(ColNumber) : With m_StartingGasRateClms(Scen) : .HeaderText = ParentModel.Scenarios(Scen).ScenarioName : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "N2" : .ValueType = GetType(Double) : End With : EvvezoDataGridView.FilterAndScenarioForThisColumn(m_StartingGasRateClms(Scen)).Scenario = ParentModel.Scenarios(Scen)
        Next
        m_StartingGasRateClms(MaxScenIndex).DividerWidth = 2

        For Scen As Integer = 0 To MaxScenIndex
            ' Date columns use the application's stored date format, as the history date column
            ' does.
            ColNumber += 1 : m_StartDateClms(Scen) = W_dgv.Columns(ColNumber) : With m_StartDateClms(Scen) : .HeaderText = ParentModel.Scenarios(Scen).ScenarioName : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = FutureApp.StoredDateFormat : .ValueType = GetType(Date) : End With : EvvezoDataGridView.FilterAndScenarioForThisColumn(m_StartDateClms(Scen)).Scenario = ParentModel.Scenarios(Scen)
        Next
        m_StartDateClms(MaxScenIndex).DividerWidth = 2

        For Scen As Integer = 0 To MaxScenIndex
            ' Autofit columns are named after their scenario but are given no HeaderText here.
            ' Unlike the numeric blocks, they get a value filter.
            ColNumber += 1 : m_AutofitClms(Scen) = W_dgv.Columns(ColNumber) : With m_AutofitClms(Scen) : .Name = "Decline Autofit (" & ParentModel.Scenarios(Scen).ScenarioName & ")" : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter : Dim Possible As New FilterForDgvOnColumn(m_AutofitClms(Scen)) : End With : EvvezoDataGridView.FilterAndScenarioForThisColumn(m_AutofitClms(Scen)).Scenario = ParentModel.Scenarios(Scen)
        Next
        m_AutofitClms(MaxScenIndex).DividerWidth = 2

        ' Remarks is the last column. Fill mode makes it take the leftover width, but it never
        ' narrows below DEFAULT_COL_WIDTH.
        ColNumber += 1 : m_W_RemarksClm = W_dgv.Columns(ColNumber) : With m_W_RemarksClm : .HeaderText = "Remarks" : .Name = .HeaderText : .MinimumWidth = DEFAULT_COL_WIDTH : .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill : Dim Possible As New FilterForDgvOnColumn(m_W_RemarksClm) : End With

        With ParentModel.Units_Label
            ' The band headers live in the separate WellsHeadersDGV, so they are relabelled here
            ' with the model's current unit labels.
            WellsHeadersDGV.Columns("clmCumulatives").HeaderText = "Cumulative Production (" & .LiqVolume & "/" & .GasVolume & ")" 'ensure labels are in the right units in case model changed
            WellsHeadersDGV.Columns("clmOilReserves").HeaderText = "Oil Remaining (" & .LiqVolume & ")" 'ensure labels are in the right units in case model changed
            WellsHeadersDGV.Columns("clmGasReserves").HeaderText = "Gas Remaining (" & .GasVolume & ")" 'ensure labels are in the right units in case model changed
        End With


    End Sub

    ''' <summary>
    ''' Builds the node grid in the same way: categorisation columns for nodes, four identifying
    ''' columns, two per-scenario blocks and Remarks last. For example, with 2 node categorisations
    ''' and 3 scenarios the grid has 2+5+6 = 13 columns.
    ''' </summary>
    Public Sub CreateNodesColumns()
        Dim N_dgv As EvvezoDataGridView = NodesDGV
        N_dgv.DeleteColumnFilters()


        Dim NumberOfCatgorisationClms As Integer = ParentModel.NumberOfCategorisationsInNodeApprovalManager

        ' The count includes Remarks as well as the four identifying columns.
        Dim NumberOfBasicClms As Integer = 5

        Dim NumberOfWellsAndParmClmsPerScenario As Integer = 2
        ' As with the wells grid, the size uses m_NumberOfRunScenarios while the loops use
        ' ParentModel.Scenarios.Count, so both must match.
        Dim NumberOfClmns As Integer = NumberOfCatgorisationClms + NumberOfBasicClms + NumberOfWellsAndParmClmsPerScenario * m_NumberOfRunScenarios
        N_dgv.ColumnCount = NumberOfClmns
        Dim ColNumber As Integer = -1
        For Each cat As Categorisation In ParentModel.Categorisations
            cat.ColumnInNodeApprovalManager = Nothing
            ' Unlike the wells grid, only categorisations that apply to nodes get a column here.
            If cat.IsInApprovalManager And cat.AppliesToType Is GetType(Node) Then
                ColNumber += 1
                cat.ColumnInNodeApprovalManager = N_dgv.Columns(ColNumber)
                With cat.ColumnInNodeApprovalManager
                    .HeaderText = cat.Name
                    .DividerWidth = 0
                    .Name = cat.Name
                    Dim Possible As New FilterForDgvOnColumn(cat.ColumnInNodeApprovalManager)
                End With
            End If
        Next

        ' Network, parent and step-parent columns share divider 0, and the Node column closes the
        ' group with divider 2.
        ColNumber += 1 : m_N_NetworkClm = N_dgv.Columns(ColNumber) : With m_N_NetworkClm : .Name = "Network" : .HeaderText = .Name : .DividerWidth = 0 : Dim Possible As New FilterForDgvOnColumn(m_N_NetworkClm) : End With
        ColNumber += 1 : m_N_ParentNodeClm = N_dgv.Columns(ColNumber) : With m_N_ParentNodeClm : .Name = "Parent Node" : .HeaderText = .Name : .DividerWidth = 0 : Dim Possible As New FilterForDgvOnColumn(m_N_ParentNodeClm) : End With
        ColNumber += 1 : m_N_StepParentClm = N_dgv.Columns(ColNumber) : With m_N_StepParentClm : .Name = "Step-parent Node" : .HeaderText = .Name : .DividerWidth = 0 : Dim Possible As New FilterForDgvOnColumn(m_N_StepParentClm) : End With
        ColNumber += 1 : m_N_NodeClm = N_dgv.Columns(ColNumber) : With m_N_NodeClm : .Name = "Node" : .HeaderText = .Name : .DividerWidth = 2 : Dim Possible As New FilterForDgvOnColumn(m_N_NodeClm) : End With

        Dim MaxScenIndex As Integer = ParentModel.Scenarios.Count - 1

        ' One enabled-wells column and one total-wells column per scenario. Both arrays are
        ' rebuilt on every call.
        ReDim m_N_EnabledWellsClms(MaxScenIndex)
        ReDim m_N_TotalWellsClms(MaxScenIndex)
        For ScenNum As Integer = 0 To MaxScenIndex
            ' Well counts are stored as Double with the general "G" format, so whole numbers show
            ' without decimals.
            ColNumber += 1 : m_N_EnabledWellsClms(ScenNum) = N_dgv.Columns(ColNumber) : With m_N_EnabledWellsClms(ScenNum) : .HeaderText = ParentModel.Scenarios(ScenNum).ScenarioName : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "G" : .ValueType = GetType(Double) : End With : EvvezoDataGridView.FilterAndScenarioForThisColumn(m_N_EnabledWellsClms(ScenNum)).Scenario = ParentModel.Scenarios(ScenNum)
        Next
        m_N_EnabledWellsClms(MaxScenIndex).DividerWidth = 2

        For ScenNum As Integer = 0 To MaxScenIndex
            ColNumber += 1 : m_N_TotalWellsClms(ScenNum) = N_dgv.Columns(ColNumber) : With m_N_TotalWellsClms(ScenNum) : .HeaderText = ParentModel.Scenarios(ScenNum).ScenarioName : .DividerWidth = 0 : .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight : .CellTemplate.Style.Format = "G" : .ValueType = GetType(Double) : End With : EvvezoDataGridView.FilterAndScenarioForThisColumn(m_N_TotalWellsClms(ScenNum)).Scenario = ParentModel.Scenarios(ScenNum)
        Next
        m_N_TotalWellsClms(MaxScenIndex).DividerWidth = 2

        ' As on the wells grid, Remarks fills the remaining width and is never narrower than
        ' DEFAULT_COL_WIDTH.
        ColNumber += 1 : m_N_RemarksClm = N_dgv.Columns(ColNumber) : With m_N_RemarksClm : .Name = "Remarks" : .HeaderText = .Name : .MinimumWidth = DEFAULT_COL_WIDTH : .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill : Dim Possible As New FilterForDgvOnColumn(m_N_RemarksClm) : End With

    End Sub

#End Region

End Class
