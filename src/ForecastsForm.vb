' Lets the user add, delete, reorder and edit a model's forecast definitions in a grid, and writes
' the grid back into the model only when OK is pressed. On load the form builds eleven fixed
' setting columns, one radio column per scenario, one check/drop-down column per project group and
' per ungrouped project, and a trailing Description column. It then copies each ForecastDefinition
' into a row whose Tag holds that definition. Rows are marked master, parent or child to show
' rollup, standard and variant forecasts, and three radio buttons plus context-menu items switch
' the current row between these kinds. The m_initialising and m_CodeIsUpdatingRadioButtons flags
' keep event handlers from reacting to changes the code itself makes.
Imports EvvezoTaskDialog.EvvezoMessageBox
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Linq
Imports FutureUtilities
Imports System.Collections.Specialized

''' <summary>
''' Grid positions of the fixed columns must follow the columnIndices enum, and scenario columns
''' start right after DurationsProbability; AddNewForecast, TransferForecastDataToRow and
''' ContextMenuStrip1_Opening all rely on that layout.
''' </summary>
Public Class ForecastsForm
    Inherits EditNonEntityInModelForm

    ''' <summary>
    ''' The model whose forecasts are edited. It also supplies the scenarios, project groups and
    ''' unit conversion that the columns and cells are built from.
    ''' </summary>
    Dim m_Model As Model
    ''' <summary>
    ''' Set only in Form_Load, around column creation and row filling. CellValidating and
    ''' CellValueChanged return at once while it is True.
    ''' </summary>
    Dim m_initialising As Boolean 'Indicates that the form is being initialised. This might be useful in code that would otherwise be trigrered by even code to amend the form. So only execute the code if not initialising.
    ''' <summary>
    ''' True while UpdateRadioButtonsDisplay sets a radio button to match a row, so
    ''' RollupRadioButton_CheckedChanged does not turn that display update into a type change on the
    ''' current row.
    ''' </summary>
    Dim m_CodeIsUpdatingRadioButtons As Boolean = False
   
    ''' <summary>
    ''' References to the fixed columns, kept so their tooltips can be set after creation and so
    ''' Description can be sized in the Shown handler.
    ''' </summary>
    Dim NameColumn As DataGridViewColumn
    Dim EnabledColumn As DataGridViewColumn
    Dim WriteResultsColumn As DataGridViewColumn
    Dim IncrementsSeparatelyColumn As DataGridViewColumn
    Dim IgnoreConstraintsColumn As DataGridViewColumn
    Dim IgnorePowerAndGhgColumn As DataGridViewColumn
    Dim ReportImpactsColumn As DataGridViewColumn
    Dim AllowIndividualScenarios As DataGridViewColumn
    Dim DescriptionColumn As DataGridViewColumn
    Dim ReservesProbSumColumn As DataGridViewColumn
    Dim RatesProbSumColumn As DataGridViewColumn
    Dim DurationsProbSumColumn As DataGridViewColumn
    ''' <summary>
    ''' These four lists split the added columns by kind. btnOK_Click and RemoveIndividualScenarios
    ''' walk them to find scenario and inclusion cells, and BasicColumns.Count (11) marks the index
    ''' where the scenario columns begin.
    ''' </summary>
    Dim BasicColumns As New List(Of DataGridViewColumn)
    Dim ScenarioColumns As New List(Of DataGridViewColumn)
    Dim ProjectGroupColumns As New List(Of DataGridViewColumn)
    Dim UngroupedProjectColumns As New List(Of DataGridViewColumn)
    ''' <summary>
    ''' Value of the AllowIndividualScenarios cell captured in CellBeginEdit, compared in
    ''' CellEndEdit to detect a change from ticked to unticked.
    ''' </summary>
    Dim m_IsIndivScenarioAllowedBeforeEdit As Boolean
    ''' <summary>
    ''' Column positions 0 to 10 of the fixed columns. CreateColumns adds them in exactly this
    ''' order, which is what lets these values address the right cells.
    ''' </summary>
    Private Enum columnIndices
        ForecastName
        Enabled
        WriteResults
        ReportIncrementsSeparately
        ReportImpacts
        IgnoreConstraints
        IgnorePowerAndGhg
        AllowIndividualScenarios
        ReservesProbability
        RatesProbability
        DurationsProbability
    End Enum

    ''' <summary>
    ''' Only stores the model and sets the grid styles and title; columns and rows are built later,
    ''' in Form_Load.
    ''' </summary>
    Public Sub New(ParentRun As Model)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ApplyOSFont(Me)

        ' Add any initialization after the InitializeComponent() call.
        m_Model = ParentRun
        Me.Text = "Add/Edit Forecasts [" & m_Model.Name & "]"
        With dgvForecasts
            ' Child rows (variant forecasts) are red italic and master rows (rollups) bold, so the
            ' kind of each row is visible in the grid.
            .ChildRowDefaultCellStyle.ForeColor = Color.Red
            .ChildRowDefaultCellStyle.Font = New Font(dgvForecasts.Font, FontStyle.Italic)
            .MasterRowDefaultCellStyle.Font = New Font(dgvForecasts.Font, FontStyle.Bold)
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        End With
        dgvForecasts.MasterRowDefaultCellStyle.Font = New Font(dgvForecasts.Font, FontStyle.Bold)
        dgvForecasts.ShouldCurrentRowBeUnderlined = True
        fMainForm.SetHelpTopicID(Me, HelpTopics.ForecastsForm)
    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            dgvForecasts.SuspendLayout()
            ' Raised before building so the validation and value-changed handlers ignore the many
            ' cell writes made by CreateColumns and FillRows.
            m_initialising = True
            CreateColumns()
            FillRows()
            ' Must come after CreateColumns, which creates the probability columns this disables.
            SetReadOnlyProbabilitiesColumns()
            ' UpdateEnabling reads the row at the given index, so it is only called when a current
            ' cell exists.
            If dgvForecasts.CurrentCell IsNot Nothing Then
                UpdateEnabling(dgvForecasts.CurrentCell.RowIndex)
            End If
            m_initialising = False
            dgvForecasts.ResumeLayout()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Disables the three cumulative-probability columns when they cannot be used. With a single
    ''' scenario all three are disabled. Independently, each one is disabled if no scenario has a
    ''' non-NaN value for that probability. The second check runs later, so its tooltip replaces the
    ''' first: a one-scenario model whose Reserves probability is NaN ends with the "have not been
    ''' entered" text on that column.
    ''' </summary>
    Private Sub SetReadOnlyProbabilitiesColumns()
        If m_Model.Scenarios.Count = 1 Then
            dgvForecasts.DisableColumn(ColumnIndices.ReservesProbability, Nothing)
            dgvForecasts.DisableColumn(ColumnIndices.RatesProbability, Nothing)
            dgvForecasts.DisableColumn(ColumnIndices.DurationsProbability, Nothing)
            dgvForecasts.Columns(ColumnIndices.ReservesProbability).ToolTipText = "Stochastic Calculations are disabled for single-scenario models."
            dgvForecasts.Columns(ColumnIndices.RatesProbability).ToolTipText = "Stochastic Calculations are disabled for single-scenario models."
            dgvForecasts.Columns(ColumnIndices.DurationsProbability).ToolTipText = "Stochastic Calculations are disabled for single-scenario models."
        End If

        Dim DoesAtLeastOneScenarioHaveReservesProbability As Boolean = False
        Dim DoesAtLeastOneScenarioHaveRatesProbability As Boolean = False
        Dim DoesAtLeastOneScenarioHaveDurationsProbability As Boolean = False
        ' NaN marks a probability that was never entered; one scenario with a number is enough to
        ' keep that column usable.
        For Each xScenario As Scenario In m_Model.Scenarios
            If Not Double.IsNaN(xScenario.ReservesProbability) Then
                DoesAtLeastOneScenarioHaveReservesProbability = True
            End If
            If Not Double.IsNaN(xScenario.RatesProbability) Then
                DoesAtLeastOneScenarioHaveRatesProbability = True
            End If
            If Not Double.IsNaN(xScenario.DurationsProbability) Then
                DoesAtLeastOneScenarioHaveDurationsProbability = True
            End If
        Next
        If Not DoesAtLeastOneScenarioHaveReservesProbability Then
            dgvForecasts.DisableColumn(ColumnIndices.ReservesProbability, Nothing)
            dgvForecasts.Columns(ColumnIndices.ReservesProbability).ToolTipText = "Stochastic Calculations for Reserves are disabled because Scenario probabilities have not been entered."
        End If
        If Not DoesAtLeastOneScenarioHaveRatesProbability Then
            dgvForecasts.DisableColumn(ColumnIndices.RatesProbability, Nothing)
            dgvForecasts.Columns(ColumnIndices.RatesProbability).ToolTipText = "Stochastic Calculations for Rates are disabled because Scenario probabilities have not been entered."
        End If
        If Not DoesAtLeastOneScenarioHaveDurationsProbability Then
            dgvForecasts.DisableColumn(ColumnIndices.DurationsProbability, Nothing)
            dgvForecasts.Columns(ColumnIndices.DurationsProbability).ToolTipText = "Stochastic Calculations for Durations are disabled because Scenario probabilities have not been entered."
        End If
    End Sub

    ''' <summary>
    ''' Fills the grid in two passes. The first sizes the grid to the forecast count and writes each
    ''' forecast into the row with the same index. The second sets each row's kind and moves each
    ''' variant directly below its parent standard forecast when the nearest parent row above it is
    ''' some other row.
    ''' </summary>
    Private Sub FillRows()
        dgvForecasts.RowCount = m_Model.ForecastDefinitions.Count
        dim xRow As MasterParentChildDataGridViewRow
        Dim xForecast As ForecastDefinition
        For iForecastNo As Integer = 0 To m_Model.ForecastDefinitions.Count - 1
            xForecast = m_Model.ForecastDefinitions(iForecastNo)
            xRow = dgvForecasts.ParentChildRow(iForecastNo)
            TransferForecastDataToRow(xForecast, xRow)
        Next
        Dim ParentStandardForecastRow As Integer
        For iForecastNo As Integer = 0 To m_Model.ForecastDefinitions.Count - 1
            xForecast = m_Model.ForecastDefinitions(iForecastNo)
            ' The row is looked up by its Tag instead of by iForecastNo, because SetRowIndex in
            ' earlier iterations may already have moved rows.
            Dim RowIndex As Integer = dgvForecasts.RowIndexOfEntity(xForecast)
            xRow = dgvForecasts.ParentChildRow(RowIndex)
            If xForecast.IsVariantForecast Then
                ParentStandardForecastRow = dgvForecasts.RowIndexOfEntity(xForecast.ParentStandardForecast)
                ' Example: the parent is in row 2 and the variant in row 6, but row 4 is the
                ' nearest parent row above the variant; the variant is moved to row 3 so that it
                ' sits under row 2.
                If ParentStandardForecastRow <> xRow.FindAvailableParentAbove.Index Then
                    'Move to be below its parent:
                    dgvForecasts.SetRowIndex(xRow, ParentStandardForecastRow + 1)
                End If
                xRow.SetAsChildRow()
            ElseIf xForecast.IsRollup Then
                xRow.SetAsMasterRow()
            Else
                xRow.SetAsParentRow()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies one definition into a row: the fixed settings, the three probabilities converted to
    ''' GUI text, one value per scenario, project group and ungrouped project column, and finally
    ''' the description. The Tag is set first so later lookups by entity, such as RowIndexOfEntity,
    ''' find this row.
    ''' </summary>
    Private Sub TransferForecastDataToRow(ByRef xForecast As ForecastDefinition, ByRef xRow As MasterParentChildDataGridViewRow)
        xRow.Tag = xForecast
        xRow.Cells(ColumnIndices.ForecastName).Value = xForecast.Name
        xRow.Cells(ColumnIndices.Enabled).Value = xForecast.Enabled
        xRow.Cells(ColumnIndices.WriteResults).Value = xForecast.WriteResultsToDbFlag
        xRow.Cells(ColumnIndices.ReportIncrementsSeparately).Value = xForecast.IncrementalProfilesOutput
        xRow.Cells(ColumnIndices.ReportImpacts).Value = xForecast.ReportImpactsFlag
        xRow.Cells(ColumnIndices.IgnoreConstraints).Value = xForecast.IgnoreNodeConstraints
        xRow.Cells(ColumnIndices.IgnorePowerAndGhg).Value = xForecast.IgnorePowerAndGhg
        xRow.Cells(ColumnIndices.AllowIndividualScenarios).Value = xForecast.AllowIndividualScenarios
        xRow.Cells(ColumnIndices.ReservesProbability).Value = m_Model.ConvertFromFieldToGuiUnitsString(xForecast.ReservesSumProbability, PhysicalQuantityList.ftOther, 1, 1)
        xRow.Cells(ColumnIndices.RatesProbability).Value = m_Model.ConvertFromFieldToGuiUnitsString(xForecast.RatesSumProbability, PhysicalQuantityList.ftOther, 1, 1)
        xRow.Cells(ColumnIndices.DurationsProbability).Value = m_Model.ConvertFromFieldToGuiUnitsString(xForecast.DurationsSumProbability, PhysicalQuantityList.ftOther, 1, 1)
        ' Starts at BasicColumns.Count, the first scenario column (11), and stops before the last
        ' column, which is Description. Each column's Tag tells which kind of entity it stands
        ' for.
        For iCol = BasicColumns.Count To dgvForecasts.ColumnCount - 2 'Skip the Description column
            Dim ColDefinition As Object = dgvForecasts.Columns(iCol).Tag
            If ColDefinition IsNot Nothing Then
                If ColDefinition.GetType Is GetType(ProjectGroup) Then
                    Dim SelectedProjectGroupScenario As Scenario
                    ' A group missing from ProjectGroups is not in the forecast (False). A group
                    ' stored with no scenario, with the forecast's own ScenarioRun, or on a
                    ' forecast that does not allow individual scenarios shows as checked, meaning
                    ' the default scenario (True). Only a different scenario, with individual
                    ' scenarios allowed, shows that scenario's name. btnOK_Click writes these
                    ' three states back the same way.
                    If xForecast.ProjectGroups.TryGetValue(ColDefinition, SelectedProjectGroupScenario) Then
                        If SelectedProjectGroupScenario IsNot Nothing And xForecast.AllowIndividualScenarios And
                            SelectedProjectGroupScenario IsNot xForecast.ScenarioRun Then
                            xRow.Cells(iCol).Value = SelectedProjectGroupScenario.ScenarioName
                        Else
                            xRow.Cells(iCol).Value = True
                        End If
                    Else
                        xRow.Cells(iCol).Value = False
                    End If
                ElseIf ColDefinition.GetType Is GetType(Project) Then
                    Dim SelectedProjectScenario As Scenario
                    ' Same three-state mapping as for project groups, read from UngroupedProjects.
                    If xForecast.UngroupedProjects.TryGetValue(ColDefinition, SelectedProjectScenario) Then
                        If SelectedProjectScenario IsNot Nothing And xForecast.AllowIndividualScenarios And
                            SelectedProjectScenario IsNot xForecast.ScenarioRun Then
                            xRow.Cells(iCol).Value = SelectedProjectScenario.ScenarioName
                        Else
                            xRow.Cells(iCol).Value = True
                        End If
                    Else
                        xRow.Cells(iCol).Value = False
                    End If
                ElseIf ColDefinition.GetType Is GetType(Scenario) OrElse ColDefinition.GetType Is GetType(Run) Then
                    If xForecast.ScenarioRun Is ColDefinition Then
                        xRow.Cells(iCol).Value = True
                    Else
                        xRow.Cells(iCol).Value = False
                    End If
                End If
            End If
        Next
        ' Description is addressed by name because its index depends on how many scenario and
        ' project columns were added.
        xRow.Cells("Description").Value = xForecast.Description
    End Sub

    ''' <summary>
    ''' Adds a fixed column to the grid, to the caller's list and to header group 0, then names it.
    ''' Each Add appends at the next index, so calls must follow the columnIndices order. Sorting is
    ''' turned off because row order carries meaning: it becomes each forecast's Index and decides
    ''' which parent a variant sits under.
    ''' </summary>
    Private Sub InitializeDGVColumn(ByRef dgvColumn As DataGridViewColumn, colName As String, headerText As String, isFrozen As Boolean,
                                    columnGroup As List(Of DataGridViewColumn))
        dgvForecasts.Columns.Add(dgvColumn)
        columnGroup.Add(dgvColumn)
        dgvForecasts.ColumnGroups(0).AddColumn(dgvColumn)
        With dgvColumn
            .Name = colName
            .HeaderText = headerText
            .Frozen = isFrozen
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
    End Sub

    ''' <summary>
    ''' Builds the columns in this order: the fixed settings (group 0, blank header), one radio
    ''' column per scenario (group 1), one check/drop-down column per project group (group 2), one
    ''' per ungrouped project (group 3), and then the ungrouped Description column last.
    ''' TransferForecastDataToRow, btnOK_Click and AddNewForecast depend on this order.
    ''' </summary>
    Private Sub CreateColumns()

        Dim xColumn As DataGridViewColumn
        Dim xUngroupedProjects = m_model.UngroupedProjects

        dgvForecasts.AddColumnGroup()
        dgvForecasts.ColumnGroups(0).FractionOfHeaderHeight = 0.33
        dgvForecasts.ColumnGroups(0).HeaderText = ""

        '"Forecasts
        NameColumn = New DataGridViewTextBoxColumn 'Ensure a different datatype to the object being created for ReadOnly cells
        ' Name and Enabled are frozen so they stay visible while scrolling across many scenario
        ' and project columns.
        InitializeDGVColumn(NameColumn, "Forecasts", "Forecasts", True, BasicColumns)

        '"Enabled
        EnabledColumn = New DataGridViewCheckBoxColumn 'Ensure a different datatype to the object being created for ReadOnly cells
        InitializeDGVColumn(EnabledColumn, "Enabled", "Enabled", True, BasicColumns)
        EnabledColumn.ToolTipText = "If unticked, no calculations are carried out"


        '"Write Results to Database",
        WriteResultsColumn = New DataGridViewCheckBoxColumn
        InitializeDGVColumn(WriteResultsColumn, "WriteResults", "Write Results to Database", False, BasicColumns)
        WriteResultsColumn.ToolTipText = "If unticked, output profiles are not written to the database (but can still be accessed from memory)"


        '"Report incremental profiles separately",
        IncrementsSeparatelyColumn = New DataGridViewCheckBoxColumn
        InitializeDGVColumn(IncrementsSeparatelyColumn, "IncrementsSeparately", "Report incremental profiles separately", False, BasicColumns)
        IncrementsSeparatelyColumn.ToolTipText = "If ticked, Well and Reporting Group output profiles do not include incrementals. (Reservoir and Nodes profiles always include incrementals)."


        '"Report initial impact of activities",
        ReportImpactsColumn = New DataGridViewCheckBoxColumn
        InitializeDGVColumn(ReportImpactsColumn, "ReportImpacts", "Report initial impact of activities", False, BasicColumns)
        ReportImpactsColumn.ToolTipText = "If ticked, reports the initial impact (on head node calendar day rates) of new wells, Planned Changes and Curbs"


        '"Ignore normal node constraints",
        IgnoreConstraintsColumn = New DataGridViewCheckBoxColumn
        InitializeDGVColumn(IgnoreConstraintsColumn, "IgnoreNodeConstraints", "Ignore normal node constraints", False, BasicColumns)
        IgnoreConstraintsColumn.ToolTipText = "Gives an 'Unconstrained' forecast, limited by well and 'Key Node' constraints"


        '"Ignore power and GHG",
        IgnorePowerAndGhgColumn = New DataGridViewCheckBoxColumn
        InitializeDGVColumn(IgnorePowerAndGhgColumn, "IgnorePowerAndGhG", "Ignore power and GHG", False, BasicColumns)
        IgnorePowerAndGhgColumn.ToolTipText = "Gives a forecast without power and greenhouse gases calculations"

        AllowIndividualScenarios = New DataGridViewCheckBoxColumn
        InitializeDGVColumn(AllowIndividualScenarios, "AllowIndividualScenarios", "Allow Individual Scenarios", False, BasicColumns)
        AllowIndividualScenarios.ToolTipText = "Allows setting individual scenarios for each project or project group, independent of the forecast scenario"

        '"Cumulative Probability for Reserves",
        ReservesProbSumColumn = New DataGridViewTextBoxColumn 'Ensure a different datatype to the object being created for ReadOnly cells
        InitializeDGVColumn(ReservesProbSumColumn, "ReservesSumProbability", "Cumulative Probability for Reserves", False, BasicColumns)
        ReservesProbSumColumn.ToolTipText = "Cumulative probabilities for the sums of all wells"


        '"Cumulative Probability for Rates",
        RatesProbSumColumn = New DataGridViewTextBoxColumn 'Ensure a different datatype to the object being created for ReadOnly cells
        InitializeDGVColumn(RatesProbSumColumn, "RatesSumProbability", "Cumulative Probability for Rates", False, BasicColumns)
        RatesProbSumColumn.ToolTipText = "Cumulative probabilities for the sums of all wells"


        '"Cumulative Probability for Durations"
        DurationsProbSumColumn = New DataGridViewTextBoxColumn 'Ensure a different datatype to the object being created for ReadOnly cells
        InitializeDGVColumn(DurationsProbSumColumn, "DurationsSumProbability", "Cumulative Probability for Durations", False, BasicColumns)
        DurationsProbSumColumn.ToolTipText = "Cumulative probabilities for the sums of all wells"

        '"Uncertainty Scenarios",
        dgvForecasts.AddColumnGroup()
        dgvForecasts.ColumnGroups(1).FractionOfHeaderHeight = 0.33
        dgvForecasts.ColumnGroups(1).HeaderText = "Scenarios"
        ' Each scenario column's Tag holds its Scenario; btnOK_Click reads the Tag of the ticked
        ' column to set ScenarioRun.
        For Each xScenario As Scenario In m_Model.Scenarios
            xColumn = New DataGridViewRadioButtonColumn()
            dgvForecasts.Columns.Add(xColumn)
            scenarioColumns.Add(xColumn)
            dgvForecasts.ColumnGroups(1).AddColumn(xColumn)
            xColumn.Tag = xScenario
            xColumn.DefaultCellStyle.BackColor = Color.LightGoldenrodYellow
            xColumn.HeaderText = xScenario.ScenarioName
            xColumn.Name = xScenario.ScenarioName
            xColumn.ToolTipText = xScenario.Description
        Next

        dgvForecasts.AddColumnGroup()
        dgvForecasts.ColumnGroups(2).FractionOfHeaderHeight = 0.33
        dgvForecasts.ColumnGroups(2).HeaderText = "Project Groups"
        Dim ScenarioNames() As String
        For Each Projectgroup As ProjectGroup In m_Model.ProjectGroups
            ' A cell in this column has three states: unchecked ("<Not included>"), checked
            ' ("<Default scenario>"), or a scenario name picked from the list, which means an
            ' individual scenario for that group.
            Dim DropDown As New DataGridViewCheckBoxDropDownColumn()
            With DropDown
                .UncheckedValue = "<Not included>"
                .CheckedValue = "<Default scenario>"
                .BackgroundColorOnCheck = Projectgroup.Color
                .DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            End With
            ' The list holds every scenario, including the one the forecast runs; btnOK_Click
            ' stores a pick equal to ScenarioRun as no individual scenario.
            ScenarioNames = (From x In m_Model.Scenarios Select x.ScenarioName).ToArray
            DropDown.Items.AddRange(ScenarioNames)
            xColumn = DropDown
            dgvForecasts.Columns.Add(xColumn)
            projectGroupColumns.Add(xColumn)
            dgvForecasts.ColumnGroups(2).AddColumn(xColumn)
            ' The Tag is the key btnOK_Click uses when it adds the group to the forecast's
            ' ProjectGroups.
            xColumn.Tag = Projectgroup
            xColumn.HeaderText = Projectgroup.Name
            xColumn.Name = Projectgroup.Name
            If Projectgroup.IsEmpty Then
                IndicateColumnForEmptyProject(xColumn)
            Else
                xColumn.ToolTipText = Projectgroup.GetProjectsAndEntitiesText
            End If
        Next
        dgvForecasts.AddColumnGroup()
        dgvForecasts.ColumnGroups(3).FractionOfHeaderHeight = 0.33
        ' Same construction as the project group columns, with the Tag holding the ungrouped
        ' project and the tooltip listing its entities.
        For Each xUngroupedProject In xUngroupedProjects
            Dim DropDown As New DataGridViewCheckBoxDropDownColumn()
            With DropDown
                .UncheckedValue = "<Not included>"
                .CheckedValue = "<Default scenario>"
                .BackgroundColorOnCheck = xUngroupedProject.Color
                .DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            End With
            ScenarioNames = (From x In m_Model.Scenarios Select x.ScenarioName).ToArray
            DropDown.Items.AddRange(ScenarioNames)
            xColumn = DropDown
            dgvForecasts.Columns.Add(xColumn)
            ungroupedProjectColumns.Add(xColumn)
            dgvForecasts.ColumnGroups(3).AddColumn(xColumn)
            xColumn.Tag = xUngroupedProject
            xColumn.HeaderText = xUngroupedProject.Name
            xColumn.Name = xUngroupedProject.Name
            If xUngroupedProject.IsEmpty Then
                IndicateColumnForEmptyProject(xColumn)
            Else
                xColumn.ToolTipText = xUngroupedProject.GetEntitiesText
            End If
        Next
        ' Added last and outside any group, so its index is always ColumnCount - 1; loops that
        ' skip Description rely on that.
        DescriptionColumn = New DataGridViewTextBoxColumn 'Ensure a different datatype to the object being created for ReadOnly cells
        dgvForecasts.Columns.Add(DescriptionColumn)

        With DescriptionColumn
            .HeaderText = "Description"
            .Name = "Description"
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With

        ' With project groups in use, group 3 holds only the projects outside any group, so its
        ' header says so.
        If m_Model.UseProjectGroups Then
            dgvForecasts.ColumnGroups(3).HeaderText = "Ungrouped Projects"
        Else
            dgvForecasts.ColumnGroups(3).HeaderText = "Projects"
        End If



    End Sub

    Private Sub dgvForecasts_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvForecasts.CellValidating
        Try

            ' Cells written while the form is being filled are not validated.
            If m_initialising Then
                Exit Sub
            End If

            With dgvForecasts
                Select Case e.ColumnIndex
                    ' The name must be unique among the other rows and pass TableNameCheck;
                    ' cancelling keeps the editor open on the rejected name.
                    Case 0 'Names
                        Dim NewValue As String = e.FormattedValue.ToString
                        If Not IsNameOk(NewValue, .Item(e.ColumnIndex, e.RowIndex)) Then e.Cancel = True

                    Case columnIndices.ReservesProbability, columnIndices.RatesProbability, columnIndices.DurationsProbability
                        ' A blank cell is allowed and means no cumulative probability. Val reads
                        ' the leading number, so "0.9" gives 0.9 and is accepted while "1.5" is
                        ' refused; the allowed range is 0 to 1 inclusive.
                        If Not String.IsNullOrWhiteSpace(e.FormattedValue) Then
                            Dim Value As Double = Val(e.FormattedValue)
                            If Value > 1 Or Value < 0 Then
                                EvvezoMessageBox.Show("Please enter a value less than or equal to 1, or press <Esc> to cancel.",
                                                       "Edit Forecasts", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                e.Cancel = True
                            End If
                        End If
                End Select
            End With

        Catch ex As Exception
            ' Any failure during validation also keeps the cell in edit mode.
            e.Cancel = True
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Replaces text typed in a probability column with its numeric value from Val, so " 0.50"
    ''' becomes 0.5; blank cells are left as they are.
    ''' </summary>
    Private Sub dgv_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvForecasts.CellValueChanged
        Try
            If m_initialising Then
                Exit Sub
            End If

            Dim xDgv = DirectCast(sender, EvvezoDataGridView)

            With xDgv

                Select Case e.ColumnIndex

                    Case columnIndices.ReservesProbability, columnIndices.RatesProbability, columnIndices.DurationsProbability
                        If String.IsNullOrWhiteSpace(.Item(e.ColumnIndex, e.RowIndex).Value) Then
                            Exit Sub
                        Else
                            .Item(e.ColumnIndex, e.RowIndex).Value = Val(.Item(e.ColumnIndex, e.RowIndex).Value)
                        End If

                End Select

            End With
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True at once when the name equals the cell's current value, so re-confirming an
    ''' unchanged name never fails. Otherwise it collects the names of all other rows (every row
    ''' when CellToCheck is Nothing) and passes them to TableNameCheck with the model and the
    ''' ForecastDefinition type. AddNewForecast passes Nothing with IncrementNameIfNotUnique = True,
    ''' ignores the result and reads NameToCheck back through the ByRef parameter.
    ''' </summary>
    Private Function IsNameOk(ByRef NameToCheck As String, CellToCheck As DataGridViewCell, Optional IncrementNameIfNotUnique As Boolean = False) As Boolean
        If CellToCheck IsNot Nothing AndAlso NameToCheck = CStr(CellToCheck.Value) Then
            Return True
        End If
        Dim index As Integer
        Dim xCollection As StringCollection = New StringCollection
        For index = 0 To dgvForecasts.RowCount - 1
            ' The row being edited is left out so its current name does not count as a clash with
            ' itself.
            If (CellToCheck Is Nothing OrElse index <> CellToCheck.OwningRow.Index) Then
                xCollection.Add(dgvForecasts.Item(columnIndices.ForecastName, index).Value)
            End If
        Next
        Return dgvForecasts.TableNameCheck(NameToCheck, m_Model, GetType(ForecastDefinition), xCollection, IncrementNameIfNotUnique)
    End Function

    ''' <summary>
    ''' Nothing is written to the model here; all edits exist only in the grid until OK.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            IsClosingFromOkOrCancelButton = True
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the grid to the model in two passes. The first walks the existing definitions from
    ''' the end, deleting those whose row was removed and, for the others, copying the name and
    ''' clearing ParentStandardForecast. The second walks the rows top to bottom, creates
    ''' definitions for untagged rows, and copies position, kind, flags, probabilities, scenario and
    ''' project choices. Any exception, including the one for an empty grid, goes to ErrorsFromGUI
    ''' and the form stays open.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Try
            Dim xRow As MasterParentChildDataGridViewRow
            Dim xColumn As DataGridViewColumn
            Dim xForecast As ForecastDefinition
            IsClosingFromOkOrCancelButton = True
            If dgvForecasts.Rows.Count = 0 Then
                'Do not ask for additional confirmation:
                Throw New ApplicationException("It is necessary to have at least one Forecast defined.")
            End If
            'Find the forecast in the dgv and set the Index to be correct, or delete it if not present at all:
            Dim RowIndex As Integer
            ' Runs backwards so that deleting a definition cannot shift the ones not yet visited.
            For index = m_Model.ForecastDefinitions.Count - 1 To 0 Step -1
                xForecast = m_Model.ForecastDefinitions(index)
                RowIndex = dgvForecasts.RowIndexOfEntity(xForecast)
                If RowIndex = -1 Then 'delete it
                    xForecast.Delete(Nothing)
                Else
                    xForecast.Name = dgvForecasts.Rows(RowIndex).Cells(0).Value
                    xForecast.ParentStandardForecast = Nothing 'This must be set to nothing, otherwise de-tie when changing to child row will fail
                End If
            Next
            Dim WarningIssued As Boolean
            ' Rows are visited top to bottom and a parent row sits above its children, so a newly
            ' created parent already has its Tag set when its child reads xRow.ParentRow.Tag.
            For Each xRow In dgvForecasts.Rows
                xForecast = xRow.Tag
                If xForecast Is Nothing Then
                    xForecast = New ForecastDefinition(m_Model, xRow.Cells(ColumnIndices.ForecastName).Value)
                    xRow.Tag = xForecast
                End If
                ' The grid position becomes the forecast's Index, so reordering rows reorders the
                ' forecasts.
                xForecast.Index = xRow.Index
                If xRow.IsChild Then
                    xForecast.ParentStandardForecast = xRow.ParentRow.Tag
                    ' The parent's Enabled was already updated earlier in this loop, so this
                    ' compares the saved parent state with the child's ticked Enabled. The message
                    ' only informs; nothing here changes the child.
                    If Not xForecast.ParentStandardForecast.Enabled And CBool(xRow.Cells(ColumnIndices.Enabled).Value) Then
                        WarningIssued = True
                    End If
                Else
                    xForecast.ParentStandardForecast = Nothing
                    ' IsRollup is set only for non-child rows; master rows become rollups and
                    ' parent rows do not.
                    xForecast.IsRollup = xRow.IsMaster
                End If
                xForecast.WriteResultsToDbFlag = CBool(xRow.Cells(ColumnIndices.WriteResults).Value)
                xForecast.IgnoreNodeConstraints = CBool(xRow.Cells(ColumnIndices.IgnoreConstraints).Value)
                xForecast.IgnorePowerAndGhg = CBool(xRow.Cells(ColumnIndices.IgnorePowerAndGhg).Value)
                xForecast.ReportImpactsFlag = CBool(xRow.Cells(ColumnIndices.ReportImpacts).Value)
                xForecast.AllowIndividualScenarios = CBool(xRow.Cells(ColumnIndices.AllowIndividualScenarios).Value)
                xForecast.Description = xRow.Cells("Description").Value
                xForecast.IncrementalProfilesOutput = CBool(xRow.Cells(ColumnIndices.ReportIncrementsSeparately).Value)
                xForecast.Enabled = CBool(xRow.Cells(ColumnIndices.Enabled).Value)
                xForecast.ReservesSumProbability = m_Model.ConvertFromGuiStringToFieldUnits(xRow.Cells(ColumnIndices.ReservesProbability).Value, PhysicalQuantityList.ftOther, 1, 1)
                xForecast.RatesSumProbability = m_Model.ConvertFromGuiStringToFieldUnits(xRow.Cells(ColumnIndices.RatesProbability).Value, PhysicalQuantityList.ftOther, 1, 1)
                xForecast.DurationsSumProbability = m_Model.ConvertFromGuiStringToFieldUnits(xRow.Cells(ColumnIndices.DurationsProbability).Value, PhysicalQuantityList.ftOther, 1, 1)

                ' Radio cells allow one tick per row. If several read True the last column wins,
                ' and if none does ScenarioRun keeps its previous value.
                For Each xColumn In scenarioColumns
                    If Convert.ToBoolean(xRow.Cells(xColumn.Index).Value) Then
                        xForecast.ScenarioRun = xColumn.Tag
                    End If
                Next

                'Project and project group scenarios:
                xForecast.ProjectGroups.Clear()
                ' The dictionary is rebuilt after Clear. A checked cell adds the group with
                ' Nothing (default scenario), and an unchecked cell leaves it out. A scenario name
                ' is stored only when individual scenarios are allowed and it differs from
                ' ScenarioRun, otherwise Nothing. Example: with ScenarioRun "Base" and individual
                ' scenarios allowed, a cell showing "High" stores High, while one showing "Base"
                ' stores Nothing.
                For Each xColumn In projectGroupColumns
                    Dim xGroupCell As DataGridViewCheckBoxDropDownCell = xRow.Cells(xColumn.Index)
                    If xGroupCell.IsChecked Then
                        xForecast.ProjectGroups.Add(xColumn.Tag, Nothing)
                    ElseIf xGroupCell.IsUnchecked Then
                        'Don't record this group and continue, with no action: i.e. do nothing
                    Else
                        Dim xScenParam As Scenario = Nothing
                        If xForecast.AllowIndividualScenarios Then
                            xScenParam = m_Model.ScenarioFoundFromName(xGroupCell.Value)
                            If xScenParam Is xForecast.ScenarioRun Then xScenParam = Nothing
                        End If
                        xForecast.ProjectGroups.Add(xColumn.Tag, xScenParam)
                    End If
                Next
                ' Same rules as for project groups, applied to the ungrouped project columns.
                xForecast.UngroupedProjects.Clear()
                For Each xColumn In ungroupedProjectColumns
                    Dim xGroupCell As DataGridViewCheckBoxDropDownCell = xRow.Cells(xColumn.Index)
                    If xGroupCell.IsChecked Then
                        xForecast.UngroupedProjects.Add(xColumn.Tag, Nothing)
                    ElseIf xGroupCell.IsUnchecked Then
                        'Don't record this project and continue, with no action: i.e. do nothing
                    Else
                        Dim xScenParam As Scenario = Nothing
                        If xForecast.AllowIndividualScenarios Then
                            xScenParam = m_Model.ScenarioFoundFromName(xGroupCell.Value)
                            If xScenParam Is xForecast.ScenarioRun Then xScenParam = Nothing
                        End If
                        xForecast.UngroupedProjects.Add(xColumn.Tag, xScenParam)
                    End If
                Next
            Next
            ' Shown once after all rows are saved, however many variants triggered it.
            If WarningIssued Then EvvezoMsgBox("NB - FUTURES automatically disables all Variant Forecasts whose parent Standard Forecasts are disabled.",
                                    MsgBoxStyle.Information, "Variant Forecasts disabled because of parent Standard Forecast")
            ' The model is marked as changed on every OK, even when no cell was edited.
            m_Model.ChangesMadeButNotSaved = True
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub
    Private Sub addItemButton_Click(sender As Object, e As EventArgs) Handles addItemButton.Click
        Try
            AddNewForecast()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a forecast row with default settings and a unique name, and returns its index. The
    ''' value array covers the fixed columns plus the first scenario column, so the new forecast
    ''' runs the first scenario. Entries not set, such as IgnorePowerAndGhg and the three
    ''' probabilities, stay Nothing. When a row exists above the new one, the new row instead copies
    ''' that row's settings from WriteResults to the last project column, under that row's name plus
    ''' "_Copy".
    ''' </summary>
    Private Function AddNewForecast() As Integer

        Dim NewName As String
        Dim xRow() As Object
        Dim NewRowIndex As Integer
        ' Size DurationsProbability + 1 gives indices 0 to 11, and index 11 is the first scenario
        ' column.
        ReDim xRow(columnIndices.DurationsProbability + 1)
        NewName = "Forecast_1"
        ' Makes "Forecast_1" unique against the existing rows; NewName is read back afterwards.
        IsNameOk(NewName, Nothing, True)
        xRow(columnIndices.ForecastName) = NewName
        xRow(columnIndices.Enabled) = True
        xRow(columnIndices.WriteResults) = True
        xRow(columnIndices.ReportIncrementsSeparately) = False
        xRow(columnIndices.ReportImpacts) = True
        xRow(columnIndices.IgnoreConstraints) = False
        xRow(columnIndices.AllowIndividualScenarios) = False
        xRow(columnIndices.DurationsProbability + 1) = True 'First scenario
        NewRowIndex = dgvForecasts.AddNewRow(xRow)

        'Findings on DataGridViewRows functions below:
        'Insert and Add do different things, depending on the method overload used.
        'When adding new rows using a signature that requires you to specify the cell values for each newly created row, 
        'the DataGridView performs user-interface (UI) virtualization and stores your values in the Cells collection instead
        'of creating a new row for each record.This saves a significant amount of memory when used in a DataGridView 
        'bound to a large amount of data.

        'This is true according to: http://msdn.microsoft.com/en-us/library/28s5y4hh(v=vs.110).aspx
        'There are 4 ways of adding rows:

        'Add(Object[] values)
        'This method adds a new row that displays the values in the values array.
        'If you use this method to add rows, the DataGridView will house the values in the Cells collection of each row instead of creating the row object itself. This provides an optimized way to add rows, eliminating the overhead of creating a DataGridViewRow object for unusued rows.

        'If you add rows without setting value, grid won't create Row, but it will be created when you edit value of any not existing Cell.

        'Add()
        'This third method of adding rows is to simply call the Add method with no arguments. 
        'This adds a new empty row to the control, and its Index value will be returned by the method.
        'This is useful when you wish to add an empty set of rows that the user can fill in manually.

        'Add(Int32)
        'This overload adds a row or rows, depending on the value supplied as the count argument. 
        'The new rows will not contain any values.

        'Insert(int, Object[])
        'This method adds a new row as in the Add method, but it will be placed at the specified index location and not at the end.

        If NewRowIndex > 0 Then
            'Important: we have to set all values of the new row here (before refresh/scrolls occur)
            'as the values are otherwise not set, in a strange bug I have not been able to solve otherwise.
            'This really needs to be the dgvForecasts.rows(...) form, not the xRow() vector form on the dgvForecasts.AddNewRow method above.
            Dim NewRow As DataGridViewRow = dgvForecasts.Rows(NewRowIndex)
            Dim PreviousRow As DataGridViewRow = dgvForecasts.Rows(NewRowIndex - 1)
            ' Example: a previous row named "Base" gives "Base_Copy", which IsNameOk makes unique
            ' again if that name is already taken.
            NewName = PreviousRow.Cells(0).Value.ToString & "_Copy" 'Change the name as it cannot be a duplicate of its parent
            IsNameOk(NewName, Nothing, True)
            NewRow.Cells(0).Value = NewName
            For iCol = 2 To dgvForecasts.Columns.Count - 2 'Skip the Name and Enabled columns and the last one too ("Description column")
                NewRow.Cells(iCol).Value = PreviousRow.Cells(iCol).Value
            Next
        End If
        ' Syncs the radio buttons to the new row's kind without changing the current row, because
        ' m_CodeIsUpdatingRadioButtons is raised during the update.
        UpdateRadioButtonsDisplay(dgvForecasts.Rows(NewRowIndex))
        Return NewRowIndex
    End Function

    ''' <summary>
    ''' Removes rows from the grid only; btnOK_Click deletes a definition when no row carries it any
    ''' more.
    ''' </summary>
    Private Sub deleteItemButton_Click(sender As Object, e As EventArgs) Handles deleteItemButton.Click
        Try
            dgvForecasts.DeleteAllSelectedRows()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Button states are refreshed after the move, since the current row may now be the first or
    ''' last row.
    ''' </summary>
    Private Sub moveUpButton_Click(sender As Object, e As EventArgs) Handles moveUpButton.Click
        Try
            dgvForecasts.MoveUpAllRowsInSelection()
            UpdateEnabling(dgvForecasts.CurrentCellAddress.Y)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub moveDownButton_Click(sender As Object, e As EventArgs) Handles moveDownButton.Click
        Try
            dgvForecasts.MoveDownAllRowsInSelection()
            UpdateEnabling(dgvForecasts.CurrentCellAddress.Y)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Entering a row updates the buttons and shows that row's kind in the radio buttons.
    ''' </summary>
    Private Sub dgvForecasts_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvForecasts.RowEnter
        Try
            UpdateEnabling(e.RowIndex)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the delete and move buttons and the forecast-type box for the given row; a negative
    ''' index (no row) disables them all.
    ''' </summary>
    Private Sub UpdateEnabling(rowIndex As Integer)
        If rowIndex < 0 Then
            deleteItemButton.Enabled = False
            moveDownButton.Enabled = False
            moveUpButton.Enabled = False
            ForecastTypeGroupBox.Enabled = False
        Else
            Dim xRow As MasterParentChildDataGridViewRow = dgvForecasts.ParentChildRow(rowIndex)
            ForecastTypeGroupBox.Enabled = True
            deleteItemButton.Enabled = True
            ' A child row at index 1 is kept from moving up, since it would reach row 0 with no
            ' row above to act as its parent. Example: with 5 rows and current row 4, up is
            ' enabled and down is disabled.
            If rowIndex = 0 Or (rowIndex = 1 AndAlso xRow.IsChild) Then
                moveUpButton.Enabled = False
            Else
                moveUpButton.Enabled = True
            End If
            If rowIndex = dgvForecasts.RowCount - 1 Then
                moveDownButton.Enabled = False
            Else
                moveDownButton.Enabled = True
            End If
            UpdateRadioButtonsDisplay(xRow)
        End If
    End Sub

    ''' <summary>
    ''' Shows the row's kind in the radio buttons: master as rollup, child as variant, anything else
    ''' as standard.
    ''' </summary>
    Private Sub UpdateRadioButtonsDisplay(currentRow As MasterParentChildDataGridViewRow)
        ' Without this flag, setting Checked would make RollupRadioButton_CheckedChanged re-apply
        ' a kind to the current row, which may not be the row passed in.
        m_CodeIsUpdatingRadioButtons = True
        If currentRow.IsMaster Then
            RollupRadioButton.Checked = True
        ElseIf currentRow.IsChild Then
            VariantRadioButton.Checked = True
        Else
            StandardRadioButton.Checked = True
        End If
        m_CodeIsUpdatingRadioButtons = False
    End Sub
    Private Sub AddNewForecastToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddNewForecastToolStripMenuItem.Click
        Try
            AddNewForecast()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DeleteForecastToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteForecastToolStripMenuItem.Click
        Try
            dgvForecasts.DeleteAllSelectedRows()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Ticks every editable selected cell; the Opening handler below only enables this item when
    ''' the selection holds no text or radio columns.
    ''' </summary>
    Private Sub CheckSelectedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckSelectedToolStripMenuItem.Click
        Try
            CheckUncheckAll(True)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub UncheckSelectedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UncheckSelectedToolStripMenuItem.Click
        Try
            CheckUncheckAll(False)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same Boolean to every selected visible cell whose column is not read-only, then
    ''' commits any open edit.
    ''' </summary>
    Private Sub CheckUncheckAll(Value As Boolean)
        Dim xCell As DataGridViewCell
        For Each xCell In dgvForecasts.SelectedVisibleCells
            If Not xCell.OwningColumn.ReadOnly Then xCell.Value = Value 'Checking does not always trigger the cellvalueChanged event for checkboxes...
        Next
        dgvForecasts.EndEdit()
    End Sub

    ''' <summary>
    ''' Enables Check/Uncheck only when the selection avoids the Name column, the Description column
    ''' and the span from ReservesProbability through the last scenario column, which hold text and
    ''' radio values. Example with 3 scenarios: columns 8 to 13 are excluded, so a selection over
    ''' columns 2 to 7, or one starting at 14, enables the items, while one over 5 to 9 does not.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening
        Try
            AddNewForecastToolStripMenuItem.Enabled = True
            If dgvForecasts.CurrentCell Is Nothing Then
                DeleteForecastToolStripMenuItem.Enabled = False
            Else
                DeleteForecastToolStripMenuItem.Enabled = True
            End If

            Dim firstSelColumn As Integer = dgvForecasts.MinColumnOfSelection(True)
            Dim lastSelColumn As Integer = dgvForecasts.MaxColumnOfSelection(True)
            ' And binds tighter than OrElse, so the last two tests form a single overlap check
            ' against columns 8 to 10 + scenario count.
            If firstSelColumn = 0 OrElse lastSelColumn = dgvForecasts.ColumnCount - 1 OrElse
                firstSelColumn <= ColumnIndices.DurationsProbability + m_Model.Scenarios.Count And
                lastSelColumn >= ColumnIndices.ReservesProbability Then
                CheckSelectedToolStripMenuItem.Enabled = False
                UncheckSelectedToolStripMenuItem.Enabled = False
            Else
                CheckSelectedToolStripMenuItem.Enabled = True
                UncheckSelectedToolStripMenuItem.Enabled = True
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the matching radio button; its CheckedChanged handler then changes the current
    ''' row's kind. Choosing the kind the row already has raises no CheckedChanged, so nothing
    ''' changes.
    ''' </summary>
    Private Sub SetForecastTypeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetAsRollUpToolStripMenuItem.Click, SetAsStandardForecastToolStripMenuItem.Click, SetAsVariantForecastToolStripMenuItem.Click
        Try
            If dgvForecasts.CurrentRow Is Nothing Then Exit Sub
            If sender Is SetAsRollUpToolStripMenuItem Then
                RollupRadioButton.Checked = True
            ElseIf sender Is SetAsStandardForecastToolStripMenuItem Then
                StandardRadioButton.Checked = True
            Else
                VariantRadioButton.Checked = True
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Greys out the header and background of a column whose project or group is empty, and puts
    ''' the same tooltip on the column and its cell template so new cells get it as well.
    ''' </summary>
    Private Sub IndicateColumnForEmptyProject(ColumnToIndicate As DataGridViewColumn)
        With ColumnToIndicate
            .HeaderCell.Style.ForeColor = SystemColors.GrayText
            .DefaultCellStyle.BackColor = SystemColors.ControlLight
            .ToolTipText = "Project is empty"
            .CellTemplate.ToolTipText = "Project is empty"
        End With
    End Sub

    ''' <summary>
    ''' Sizes headers and columns once the form is visible. The header is first set tall, shrunk to
    ''' fit the captions, then enlarged by half, so 60 pixels becomes 90 and leaves extra height for
    ''' the column group headers. Description then fills the remaining width with at least 100
    ''' pixels, and the other columns fit their content.
    ''' </summary>
    Private Sub ForecastsForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        With dgvForecasts
            .ColumnHeadersHeight = 200
            .AutoResizeColumnHeadersHeight()
            .ColumnHeadersHeight = .ColumnHeadersHeight * 1.5
            DescriptionColumn.MinimumWidth = 100
            DescriptionColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .AutoResizeColumns()
        End With
    End Sub

    ''' <summary>
    ''' Handles all three radio buttons. The button being unchecked also raises the event and is
    ''' ignored. The newly checked one sets the current row's kind: rollup makes it a master row,
    ''' standard a parent row and variant a child row.
    ''' </summary>
    Private Sub RollupRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles VariantRadioButton.CheckedChanged, StandardRadioButton.CheckedChanged, RollupRadioButton.CheckedChanged
        Try
            If m_CodeIsUpdatingRadioButtons Then Exit Sub
            If Not DirectCast(sender, RadioButton).Checked Then Exit Sub
            Dim xRow As MasterParentChildDataGridViewRow = dgvForecasts.CurrentRow
            If sender Is RollupRadioButton Then
                xRow.SetAsMasterRow()
            ElseIf sender Is StandardRadioButton Then
                xRow.SetAsParentRow()
            Else 'It's the variant button
                xRow.SetAsChildRow()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub dgvForecasts_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvForecasts.CellBeginEdit

        Try
            'save IsIndivScenarioAllowed value in case it is changed
            If e.ColumnIndex = columnIndices.AllowIndividualScenarios Then
                ' Remembers the value before the edit so CellEndEdit can tell whether it went from
                ' ticked to unticked.
                m_IsIndivScenarioAllowedBeforeEdit = dgvForecasts.Item(e.ColumnIndex, e.RowIndex).Value
            'if individual scenarios not allowed, do not allow selecting individual scenarios
            ElseIf dgvForecasts.Columns(e.ColumnIndex).GetType Is GetType(DataGridViewCheckBoxDropDownColumn) AndAlso Not CBool(dgvForecasts.Item(columnIndices.AllowIndividualScenarios, e.RowIndex).Value) Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' When AllowIndividualScenarios goes from ticked to unticked, asks for confirmation. A result
    ''' of 0 restores the old tick; any other result resets the row's individual scenarios to the
    ''' default. Turning the option on asks nothing.
    ''' </summary>
    Private Sub dgvForecasts_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvForecasts.CellEndEdit
        If e.ColumnIndex = columnIndices.AllowIndividualScenarios AndAlso
            (Not CBool(dgvForecasts.Item(e.ColumnIndex, e.RowIndex).Value) And m_IsIndivScenarioAllowedBeforeEdit) Then
            If ShowWarningWithPrompt(Me,
                "This will reset all the projects and project groups with individual scenarios to the default forecast scenario",
                                     "Individual scenarios will be set to default.", "", "") = 0 Then
                dgvForecasts.Item(e.ColumnIndex, e.RowIndex).Value = m_IsIndivScenarioAllowedBeforeEdit
            Else
                RemoveIndividualScenarios(e.RowIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets every cell that is checked or shows a scenario name back to checked, which means
    ''' "&lt;Default scenario&gt;", and leaves "&lt;Not included&gt;" cells alone. TryCast skips any
    ''' cell in these columns that is not a check/drop-down cell.
    ''' </summary>
    Private Sub RemoveIndividualScenarios(ByVal rowIndex As Integer)
        For Each xGroupCol As DataGridViewColumn In ProjectGroupColumns
            Dim xCell As DataGridViewCheckBoxDropDownCell = TryCast(dgvForecasts.Item(xGroupCol.Index, rowIndex), DataGridViewCheckBoxDropDownCell)
            If xCell IsNot Nothing AndAlso Not xCell.IsUnchecked Then
                xCell.IsChecked = True
            End If
        Next
        For Each xProjectCol As DataGridViewColumn In UngroupedProjectColumns
            Dim xCell As DataGridViewCheckBoxDropDownCell = TryCast(dgvForecasts.Item(xProjectCol.Index, rowIndex), DataGridViewCheckBoxDropDownCell)
            If xCell IsNot Nothing AndAlso Not xCell.IsUnchecked Then
                xCell.IsChecked = True
            End If
        Next
    End Sub

End Class
