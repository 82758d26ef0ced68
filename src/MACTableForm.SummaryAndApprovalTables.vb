' Builds and refreshes the side grids that surround the form's main wells, nodes and modifications
' grids: the modifications columns, the reservoir summary, the approval and legend tables, and the
' separate header grids whose columns each span a group of data columns. Header widths are sums of
' visible data-column widths, so the Adjust routines must run after the main grids have their
' columns and widths, and each group boundary they compute mirrors the column order set up when
' the columns were created. Horizontal scrolling of a main grid is copied onto its header grid to
' keep the groups aligned. Double-clicking a data cell opens the entity found in the cell or row
' Tag, possibly switching the active scenario first. The approval table shows the stages of the
' current row's entity, with m_NameInApprovalTable caching the name shown in the approval label.
Partial Friend Class MACTableForm
    Inherits ModelViewControl

    ''' <summary>
    ''' Name currently shown after "Approval - " in the approval label; reset to empty when no
    ''' entity is shown, and compared in UpdateApprovalTable so the label text is only rewritten
    ''' when the entity changes.
    ''' </summary>
    Private m_NameInApprovalTable As String

    ''' <summary>
    ''' Minimum width, in pixels, of the fill-mode Remarks column.
    ''' </summary>
    Private Const DEFAULT_COL_WIDTH As Integer = 100

    ''' <summary>
    ''' These four well columns bound header groups 2 and 3 in AdjustWellHeaderColumns; they are not
    ''' assigned in this file, so they must be set before that method runs.
    ''' </summary>
    Private m_CumOilClm As DataGridViewColumn
    Private m_CumGasClm As DataGridViewColumn
    Private m_HistOilRateClm As DataGridViewColumn
    Private m_DateOfLastHistClm As DataGridViewColumn

    ''' <summary>
    ''' Column count is six fixed columns, one more when project groups are used, plus one
    ''' implementation and one termination column per run scenario. For example, three scenarios
    ''' without project groups give 6 + 6 = 12 columns: 0 to 4 fixed, 5 to 7 implementation, 8 to 10
    ''' termination, 11 Remarks.
    ''' </summary>
    Public Sub CreateModificationsColumns()

        Dim ModifDGV As EvvezoDataGridView = Me.ModificationsDGV
        ' Starts at -1 because it is incremented before every column is taken, so the first column
        ' taken is index 0.
        Dim index As Integer = -1

        Dim NCols As Integer
        If ParentModel.UseProjectGroups Then
            NCols = 7
        Else
            NCols = 6
        End If

        'We create the first column: Type
        NCols += 2 * m_NumberOfRunScenarios     'One column for Implementation and one for Termination
        ' Setting ColumnCount creates plain columns that are then configured strictly in order;
        ' this order must match the five groups summed by AdjustModificationHeaderColumns.
        ModifDGV.ColumnCount = NCols
        index += 1

        m_M_TypeClm = ModifDGV.Columns(index)
        With m_M_TypeClm
            .Name = "Type"
            .HeaderText = .Name
            .DividerWidth = 0
            Dim TypeFilter As New FilterForDgvOnColumn(m_M_TypeClm)
        End With

        'creating the second column: Modification
        index += 1
        m_M_ModificationClm = ModifDGV.Columns(index)
        With m_M_ModificationClm
            .Name = "Modification"
            .HeaderText = .Name
            .DividerWidth = 0
            Dim ModificationFilter As New FilterForDgvOnColumn(m_M_ModificationClm)
        End With

        'creating the column: Entity Affected 
        index += 1
        m_M_EntityAffectedClm = ModifDGV.Columns(index)
        With m_M_EntityAffectedClm
            .Name = "Entity Modified"
            .HeaderText = .Name
            ' The wider divider closes the first header group (Type through Entity Modified).
            .DividerWidth = 2
            Dim EntityAffectedFilter As New FilterForDgvOnColumn(m_M_EntityAffectedClm)
        End With

        'create the activity column
        index += 1
        m_M_ActivityGpClm = ModifDGV.Columns(index)
        m_M_ActivityGpClm.HeaderText = "Activity Group"
        m_M_ActivityGpClm.Name = m_M_ActivityGpClm.HeaderText
        Dim ActivityGpFilter As New FilterForDgvOnColumn(m_M_ActivityGpClm)

        'create the project column
        index += 1
        m_M_ProjectClm = ModifDGV.Columns(index)
        m_M_ProjectClm.HeaderText = "Project"
        m_M_ProjectClm.Name = m_M_ProjectClm.HeaderText
        Dim ProjectFilter As New FilterForDgvOnColumn(m_M_ProjectClm)

        ' Whichever of Project or Project Group is last in the second group gets the wide divider;
        ' Nothing is stored when groups are unused, and AdjustModificationHeaderColumns tests for
        ' that to find the group's end.
        If ParentModel.UseProjectGroups Then
            index += 1
            m_M_ProjectGpClm = ModifDGV.Columns(index)
            m_M_ProjectGpClm.HeaderText = "Project Group"
            m_M_ProjectGpClm.Name = m_M_ProjectGpClm.HeaderText
            m_M_ProjectGpClm.DividerWidth = 2
            m_M_ProjectClm.DividerWidth = 0
            Dim ProjectGpFilter As New FilterForDgvOnColumn(m_M_ProjectGpClm)
        Else
            m_M_ProjectGpClm = Nothing
            m_M_ProjectClm.DividerWidth = 2
        End If

        'Creating the dates column: Implementation
        Dim LastScenarioIndex As Integer = ParentModel.Scenarios.Count - 1
        ' The two loops below each take Scenarios.Count columns, so the columns reserved above
        ' through m_NumberOfRunScenarios must cover that many or the column index runs past the
        ' end.
        ReDim m_M_ImplementationDate(LastScenarioIndex)
        ReDim m_M_TerminationDate(LastScenarioIndex)
        For sc As Integer = 0 To LastScenarioIndex
            index += 1
            m_M_ImplementationDate(sc) = ModifDGV.Columns(index)
            With m_M_ImplementationDate(sc)
                .HeaderText = ParentModel.Scenarios(sc).ScenarioName
                .DividerWidth = 0
                ' Styling the cell template makes cells created later inherit right alignment and
                ' the stored date format; Date as ValueType lets that format apply to the values.
                .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .CellTemplate.Style.Format = FutureApp.StoredDateFormat
                .ValueType = GetType(Date)
                ' The scenario attached to the column is what SingleEntityEdit reads to make that
                ' scenario active on double-click.
                EvvezoDataGridView.FilterAndScenarioForThisColumn(m_M_ImplementationDate(sc)).Scenario = ParentModel.Scenarios(sc)
            End With
        Next
        ' Indexing the last element assumes at least one scenario; its wide divider closes the
        ' implementation group.
        m_M_ImplementationDate(LastScenarioIndex).DividerWidth = 2

        'Creating the dates column: Termination
        For sc As Integer = 0 To LastScenarioIndex
            index += 1
            m_M_TerminationDate(sc) = ModifDGV.Columns(index)
            With m_M_TerminationDate(sc)
                .HeaderText = ParentModel.Scenarios(sc).ScenarioName
                .DividerWidth = 0
                .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .CellTemplate.Style.Format = FutureApp.StoredDateFormat
                .ValueType = GetType(Date)
                EvvezoDataGridView.FilterAndScenarioForThisColumn(m_M_TerminationDate(sc)).Scenario = ParentModel.Scenarios(sc)
            End With
        Next
        m_M_TerminationDate(LastScenarioIndex).DividerWidth = 2

        'Remarks column
        index += 1
        m_M_RemarksClm = ModifDGV.Columns(index)
        With m_M_RemarksClm
            .Name = "Remarks"
            .HeaderText = .Name
            .MinimumWidth = DEFAULT_COL_WIDTH
            ' Fill mode lets Remarks take whatever width the other columns leave, never narrower
            ' than the minimum.
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Dim ModificationFilter As New FilterForDgvOnColumn(m_M_RemarksClm)
        End With
    End Sub

    ''' <summary>
    ''' Only the wells grid has a summary table; calls for other grids do nothing.
    ''' </summary>
    Private Sub CreateSummaryTable(ByVal DGVToRefresh As EvvezoDataGridView)

        If DGVToRefresh Is WellsDGV Then
            CreateReservoirSummaryTable()
        End If
    End Sub

    ''' <summary>
    ''' Layout is a label column, then one oil column per scenario, then one gas column per
    ''' scenario. With two scenarios there are five columns, and wide dividers fall after column 0
    ''' and after column 2, the last oil column.
    ''' </summary>
    Private Sub CreateReservoirSummaryTable()
        Dim SumDGV As EvvezoDataGridView = Me.dgvWellSummary
        SumDGV.ColumnCount = 1 + (2 * m_NumberOfRunScenarios)
        For c As Integer = 0 To SumDGV.ColumnCount - 1
            SumDGV.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            SumDGV.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Column m_NumberOfRunScenarios is the last oil column, so its divider separates oil
            ' from gas.
            If c = 0 OrElse c = m_NumberOfRunScenarios Then
                SumDGV.Columns(c).DividerWidth = 2
            End If
        Next

        SumDGV.Columns(0).Frozen = True
        SumDGV.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        'Col headers
        If ParentModel Is Nothing Then
            SumDGV.Columns(1).HeaderText = "Oil"
            SumDGV.Columns(2).HeaderText = "Gas"
        Else
            For s As Integer = 0 To m_NumberOfRunScenarios - 1
                SumDGV.Columns(s + 1).HeaderText = "Oil - " & ParentModel.Scenarios(s).ScenarioName
                SumDGV.Columns(s + 1 + m_NumberOfRunScenarios).HeaderText = "Gas - " & ParentModel.Scenarios(s).ScenarioName
            Next
        End If

        'Row headers
        SumDGV.RowCount = 6
        SumDGV.Rows(0).Cells(0).Value = "STOIIP/ Total GIIP (" & ParentModel.Units_Label.LiqVolume & "/" & ParentModel.Units_Label.GasVolume & ")"
        SumDGV.Rows(1).Cells(0).Value = "Solution GIIP (" & ParentModel.Units_Label.GasVolume & ")"
        SumDGV.Rows(1).DividerHeight = 2
        SumDGV.Rows(2).Cells(0).Value = "Cumulative Production (" & ParentModel.Units_Label.LiqVolume & "/" & ParentModel.Units_Label.GasVolume & ")"
        SumDGV.Rows(3).Cells(0).Value = "RF To Date, %"
        SumDGV.Rows(3).DividerHeight = 2
        SumDGV.Rows(4).Cells(0).Value = "Ultimate Recovery (" & ParentModel.Units_Label.LiqVolume & "/" & ParentModel.Units_Label.GasVolume & ")"
        SumDGV.Rows(5).Cells(0).Value = "Ultimate RF, %"

        'This colors the 2nd row of the oil columns
        For s As Integer = 1 To m_NumberOfRunScenarios
            SumDGV.Rows(1).Cells(s).Style.BackColor = Color.LightGray
        Next

        SumDGV.ClearSelection()
        ' The minimum is set before AutoResizeColumns so the auto-size cannot shrink the label
        ' column below it.
        SumDGV.Columns(0).MinimumWidth = 188
        SumDGV.AutoResizeColumns()

        SumDGV = Nothing
    End Sub

    ''' <summary>
    ''' The wells, nodes and modifications panels each get the same three-stage approval layout.
    ''' </summary>
    Private Sub InitializeApprovalTables()
        InitializeApprovalTable(Me.dgvWellApproval)
        InitializeApprovalTable(Me.dgvNodeApproval)
        InitializeApprovalTable(Me.dgvModificationApproval)
    End Sub

    ''' <summary>
    ''' Column 0 holds the stage names; UpdateApprovalTable fills column 1 with the date and column
    ''' 2 with the person. Rows share the client height left under the headers, e.g. (100 - 22) / 3
    ''' = 26 pixels each.
    ''' </summary>
    Private Sub InitializeApprovalTable(ByVal dgvApproval As EvvezoDataGridView)
        With dgvApproval
            .RowCount = 3

            .Item(0, 0).Value = "Submitted"
            .Item(0, 1).Value = "Approved"
            .Item(0, 2).Value = "Endorsed"
            Dim RowHeight As Integer = CInt((dgvApproval.ClientRectangle.Height - dgvApproval.ColumnHeadersHeight) / dgvApproval.RowCount)
            Dim j As Integer
            For j = 0 To dgvApproval.RowCount - 1
                .Rows(j).Height = RowHeight
            Next

            .ClearSelection()
        End With
    End Sub

    ''' <summary>
    ''' Fills the wells, nodes and modifications legends identically.
    ''' </summary>
    Private Sub InitializeLegendTables()
        InitializeLegendTable(Me.dgvLegendForWells)
        InitializeLegendTable(Me.dgvLegendForNodes)
        InitializeLegendTable(Me.dgvLegendForModifications)
    End Sub

    ''' <summary>
    ''' One legend row with one cell per approval state, where the column index equals the state's
    ''' enum value; the loop runs from 0 to Endorsed, so any value not matched by a Case leaves its
    ''' cell untouched. The grid height is then cut to one row.
    ''' </summary>
    Private Sub InitializeLegendTable(ByVal dgvLegend As EvvezoDataGridView)

        For Index As Integer = 0 To EntityInModel.ApprovalStates.Endorsed
            Select Case Index
                Case EntityInModel.ApprovalStates.Working
                    dgvLegend.Item(Index, 0).Value = EntityInModel.ApprovalStates.Working.ToString
                    dgvLegend.Item(Index, 0).Style.BackColor = EntityInModel.ApprovalColors.Working
                Case EntityInModel.ApprovalStates.Submitted
                    dgvLegend.Item(Index, 0).Value = EntityInModel.ApprovalStates.Submitted.ToString
                    dgvLegend.Item(Index, 0).Style.BackColor = EntityInModel.ApprovalColors.Submitted
                Case EntityInModel.ApprovalStates.Approved
                    dgvLegend.Item(Index, 0).Value = EntityInModel.ApprovalStates.Approved.ToString
                    dgvLegend.Item(Index, 0).Style.BackColor = EntityInModel.ApprovalColors.Approved
                Case EntityInModel.ApprovalStates.Endorsed
                    dgvLegend.Item(Index, 0).Value = EntityInModel.ApprovalStates.Endorsed.ToString
                    dgvLegend.Item(Index, 0).Style.BackColor = EntityInModel.ApprovalColors.Endorsed
            End Select
        Next
        dgvLegend.Height = dgvLegend.Rows(0).Height

        dgvLegend.ClearSelection()
    End Sub

    ''' <summary>
    ''' Chooses the header-fitting routine for the given main grid; other grids are ignored.
    ''' </summary>
    Private Sub AdjustHeaderColumns(ByVal DGVToRefresh As EvvezoDataGridView)
        If DGVToRefresh Is WellsDGV Then
            AdjustWellHeaderColumns()
        ElseIf DGVToRefresh Is NodesDGV Then
            AdjustNodeHeaderColumns()
        ElseIf DGVToRefresh Is ModificationsDGV Then
            AdjustModificationHeaderColumns()
        End If
    End Sub

    ''' <summary>
    ''' Eleven header columns: up to the well column, activity group through project or project
    ''' group, cumulative oil and gas, historic oil rate through last history date, six blocks of
    ''' one column per scenario, and one trailing column. Hidden data columns add nothing to a
    ''' header's width.
    ''' </summary>
    Private Sub AdjustWellHeaderColumns()
        For index As Integer = 0 To 10
            Dim firstClmIndex As Integer
            Dim lastClmIndex As Integer
            Select Case index
                Case 0
                    firstClmIndex = 0
                    lastClmIndex = m_WellClm.Index
                Case 1
                    firstClmIndex = m_W_ActivityGpClm.Index
                    If ParentModel.UseProjectGroups Then
                        lastClmIndex = m_W_ProjectGroupClm.Index
                    Else
                        lastClmIndex = m_W_ProjectClm.Index
                    End If
                Case 2
                    firstClmIndex = m_CumOilClm.Index
                    lastClmIndex = m_CumGasClm.Index
                Case 3
                    firstClmIndex = m_HistOilRateClm.Index
                    lastClmIndex = m_DateOfLastHistClm.Index
                Case 4 To 9
                    ' lastClmIndex keeps its value from the previous pass, since a local declared
                    ' without an initializer inside a loop is not reset each iteration. With two
                    ' scenarios and group 3 ending at column 12, groups 4 to 9 cover 13-14, 15-16
                    ' through 23-24, and group 10 covers 25.
                    firstClmIndex = lastClmIndex + 1
                    lastClmIndex = firstClmIndex + m_NumberOfRunScenarios - 1
                Case 10
                    firstClmIndex = lastClmIndex + 1
                    lastClmIndex = firstClmIndex
            End Select

            Dim w As Integer = 0
            For i As Integer = firstClmIndex To lastClmIndex
                Dim currColumn As DataGridViewColumn = Me.WellsDGV.Columns(i)
                If currColumn.Visible Then w += currColumn.Width
            Next
            With Me.WellsHeadersDGV.Columns(index)
                .Width = w
                .DividerWidth = 2
            End With
        Next

        'We add a little more width to the last header to account for the vertical scroll bar of the data GridView
        With Me.WellsHeadersDGV.Columns(Me.WellsHeadersDGV.ColumnCount - 1)
            ' Widened by the value VerticalScrollBarWidth returns, so the header spans the data
            ' grid's vertical scroll bar as well.
            .Width = .Width + Me.WellsDGV.VerticalScrollBarWidth(True)
        End With

    End Sub

    ''' <summary>
    ''' Four node header columns: up to the node column, two blocks of one column per scenario
    ''' chained from the previous end, and one trailing column.
    ''' </summary>
    Private Sub AdjustNodeHeaderColumns()

        For index As Integer = 0 To 3
            Dim firstClmIndex As Integer
            Dim lastClmIndex As Integer
            Select Case index
                Case 0
                    firstClmIndex = 0
                    lastClmIndex = m_N_NodeClm.Index
                Case 1 To 2
                    firstClmIndex = lastClmIndex + 1
                    lastClmIndex = firstClmIndex + m_NumberOfRunScenarios - 1
                Case 3
                    firstClmIndex = lastClmIndex + 1
                    lastClmIndex = firstClmIndex
            End Select

            Dim w As Integer = 0
            For i As Integer = firstClmIndex To lastClmIndex
                Dim currColumn As DataGridViewColumn = Me.NodesDGV.Columns(i)
                If currColumn.Visible Then w += currColumn.Width
            Next
            With Me.NodesHeadersDGV.Columns(index)
                .Width = w
                .DividerWidth = 2
            End With
        Next

        'We add a little more width to the last header to account for the vertical scroll bar of the data GridView
        With Me.NodesHeadersDGV.Columns(Me.NodesHeadersDGV.ColumnCount - 1)
            .Width = .Width + Me.NodesDGV.VerticalScrollBarWidth(True)
        End With
    End Sub

    ''' <summary>
    ''' Five groups matching CreateModificationsColumns: Type to Entity Modified, Activity Group to
    ''' Project or Project Group, implementation dates, termination dates and Remarks. With three
    ''' scenarios and no project groups: 0-2, 3-4, 5-7, 8-10 and 11.
    ''' </summary>
    Private Sub AdjustModificationHeaderColumns()
        For index As Integer = 0 To 4
            Dim firstClmIndex As Integer
            Dim lastClmIndex As Integer
            Select Case index
                Case 0
                    firstClmIndex = Me.m_M_TypeClm.Index
                    lastClmIndex = Me.m_M_EntityAffectedClm.Index
                Case 1
                    firstClmIndex = Me.m_M_ActivityGpClm.Index
                    If Me.m_M_ProjectGpClm IsNot Nothing Then
                        lastClmIndex = Me.m_M_ProjectGpClm.Index
                    Else
                        lastClmIndex = Me.m_M_ProjectClm.Index
                    End If
                Case 2 To 3
                    firstClmIndex = lastClmIndex + 1
                    lastClmIndex = firstClmIndex + m_NumberOfRunScenarios - 1
                Case 4
                    firstClmIndex = lastClmIndex + 1
                    lastClmIndex = firstClmIndex
            End Select

            Dim w As Integer = 0
            For i As Integer = firstClmIndex To lastClmIndex
                Dim currColumn As DataGridViewColumn = Me.ModificationsDGV.Columns(i)
                If currColumn.Visible Then w += currColumn.Width
            Next
            With Me.ModificationsHeadersDGV.Columns(index)
                .Width = w
                .DividerWidth = 2
            End With
        Next

        'We add a little more width to the last header to account for the vertical scroll bar of the data GridView
        With Me.ModificationsHeadersDGV.Columns(Me.ModificationsHeadersDGV.ColumnCount - 1)
            .Width = .Width + Me.ModificationsDGV.VerticalScrollBarWidth(True)
        End With
    End Sub

    Private Sub dgv_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WellsDGV.CellDoubleClick, NodesDGV.CellDoubleClick, ModificationsDGV.CellDoubleClick
        Try
            ' -1 is the column header row or the row header column. Clicks on either header are
            ' ignored.
            If e.RowIndex = -1 OrElse e.ColumnIndex = -1 Then Return
            ' The handler is shared by all three main grids, so the sender identifies which one
            ' was clicked; any exception is reported through ErrorsFromGUI instead of leaving the
            ' event handler.
            Dim DgvToWorkWith As EvvezoDataGridView = CType(sender, EvvezoDataGridView)
            Dim CellToEdit As DataGridViewCell = DgvToWorkWith(e.ColumnIndex, e.RowIndex)
            SingleEntityEdit(CellToEdit)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The cell Tag is tried first; only when it holds no entity is the row Tag used, and only then
    ''' is the column's scenario, when set, made active. Double-clicking a termination column of the
    ''' second scenario on a row with untagged cells activates that scenario and edits the row's
    ''' entity. With no entity in either Tag nothing is opened.
    ''' </summary>
    Private Sub SingleEntityEdit(ByVal CellToEdit As DataGridViewCell)
        Dim Ent As EntityInModel = CType(CellToEdit.Tag, EntityInModel)

        If Ent Is Nothing Then
            Ent = CType(CellToEdit.OwningRow.Tag, EntityInModel)
            Dim objScenario As Scenario = EvvezoDataGridView.FilterAndScenarioForThisColumn(CellToEdit.OwningColumn).Scenario
            If objScenario IsNot Nothing Then ParentModel.ActiveScenario = objScenario
        End If
        If Ent IsNot Nothing Then
            fMainForm.GUIEditSpecificEntity(Ent, False)
        End If

    End Sub

    ''' <summary>
    ''' Only horizontal scrolls are mirrored, copying the main grid's offset to its header grid so
    ''' the group headers stay over their columns.
    ''' </summary>
    Private Sub dgvMACTable_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles WellsDGV.Scroll, NodesDGV.Scroll, ModificationsDGV.Scroll
        Try
            If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
                Dim TargetGrid As EvvezoDataGridView = CType(sender, EvvezoDataGridView)
                Dim HeaderGrid As EvvezoDataGridView = GetDGVInfo(TargetGrid).HeaderDGV
                HeaderGrid.HorizontalScrollingOffset = TargetGrid.HorizontalScrollingOffset
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The entity comes from the current row of the grid returned by GetActiveDGV, once mainDGV is
    ''' found to have a current row.
    ''' </summary>
    Private Sub UpdateApprovalTable(ByVal mainDGV As EvvezoDataGridView)
        Dim ent As EntityInModel = Nothing
        Dim mainInfo As DGVInfo = GetDGVInfo(mainDGV)
        Dim dgvApproval As EvvezoDataGridView = mainInfo.ApprovalsDGV
        Dim labApproval As Label = mainInfo.ApprovalsLabel

        If mainDGV.CurrentRow IsNot Nothing Then
            ent = CType(GetActiveDGV().CurrentRow.Tag, EntityInModel)
        End If

        ' Item takes column then row, so r walks the date and person columns 1-2 and c the three
        ' stage rows; every row is painted in the Working colour and the label reset.
        If ent Is Nothing Then
            Dim r As Integer = 1
            Dim c As Integer
            Do While (r <= 2)
                c = 0
                Do While (c <= 2)
                    ' Cells are only written when their text differs, avoiding needless value
                    ' changes on each refresh.
                    If CType(dgvApproval.Item(r, c).Value, String) <> "" Then dgvApproval.Item(r, c).Value = ""
                    dgvApproval.Rows.Item(c).DefaultCellStyle.BackColor = EntityInModel.ApprovalColors.Working
                    c += 1
                Loop
                r += 1
            Loop

            If labApproval.Text <> "Approval" Then labApproval.Text = "Approval"
            m_NameInApprovalTable = ""
        Else
            Dim ApprovalDate As Date
            Dim ApprovalBy As String
            Dim rowColor As Color
            ' Row r is one stage: 0 submitted, 1 approved, 2 endorsed. A stage without a date
            ' shows an empty date and the Working colour even if a name is recorded; an entity
            ' submitted but not yet approved shows row 0 coloured with its date and rows 1 and 2
            ' in the Working colour.
            For r As Integer = 0 To 2
                Select Case r
                    Case 0
                        ApprovalDate = ent.SubmittedDate
                        ApprovalBy = ent.SubmittedBy
                        rowColor = EntityInModel.ApprovalColors.Submitted
                    Case 1
                        ApprovalDate = ent.ApprovedDate
                        ApprovalBy = ent.ApprovedBy
                        rowColor = EntityInModel.ApprovalColors.Approved
                    Case 2
                        ApprovalDate = ent.EndorsedDate
                        ApprovalBy = ent.EndorsedBy
                        rowColor = EntityInModel.ApprovalColors.Endorsed
                End Select
                ' Comparing a Date with Nothing tests for the default Date value, used here as
                ' "stage not reached".
                If ApprovalDate = Nothing Then
                    If CType(dgvApproval.Item(1, r).Value, String) <> "" Then dgvApproval.Item(1, r).Value = ""
                    rowColor = EntityInModel.ApprovalColors.Working
                ElseIf CType(dgvApproval.Item(1, r).Value, String) <> ToFUTUREStoredDateFormat(ApprovalDate) Then
                    dgvApproval.Item(1, r).Value = ToFUTUREStoredDateFormat(ApprovalDate)
                End If

                If CType(dgvApproval.Item(2, r).Value, String) <> ApprovalBy Then dgvApproval.Item(2, r).Value = ApprovalBy

                dgvApproval.Rows.Item(r).DefaultCellStyle.BackColor = rowColor

            Next

            ' Relabel only when the shown entity changes, using the cached name.
            If ent.Name <> m_NameInApprovalTable Then
                labApproval.Text = "Approval - " & ent.Name
                m_NameInApprovalTable = ent.Name
            End If
        End If
        ' Clears the selection so no approval cell appears highlighted after the update.
        dgvApproval.ClearSelection()
    End Sub

    ''' <summary>
    ''' Refreshes the reservoir summary only when the wells grid is passed; the node and
    ''' modification branches leave their tables unchanged.
    ''' </summary>
    Private Sub UpdateSummaryTable(ByVal mainDGV As EvvezoDataGridView)
        If mainDGV Is WellsDGV Then
            UpdateReservoirSummaryTable()
        ElseIf mainDGV Is NodesDGV Then

        ElseIf mainDGV Is ModificationsDGV Then

        End If
    End Sub

End Class
