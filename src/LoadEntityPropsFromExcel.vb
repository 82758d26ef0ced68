''' <summary>
''' Dialog over LoadEntityPropsFromExcelPresentationModel: the user picks a workbook and range,
''' sees the data, assigns each column to a property of the chosen entity type, chooses the
''' scenarios, and imports. Column assignments can be kept in XML templates.
''' </summary>
Public Class LoadEntityPropsFromExcel

    Private ReadOnly m_PM As LoadEntityPropsFromExcelPresentationModel

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        m_PM = New LoadEntityPropsFromExcelPresentationModel(FutureApp.ActiveModel)
        m_PM.messageBoxCaption = Text

        ExcelFileTextBox.DataBindings.Add("Text", m_PM, "SourceExcelFilePath", False, DataSourceUpdateMode.OnValidation)
        ExcelRangeTextBox.DataBindings.Add("Text", m_PM, "SourceExcelRange", False, DataSourceUpdateMode.OnValidation)
        HeadersCheckBox.DataBindings.Add("Checked", m_PM, "SourceHasDataHeaders", False, DataSourceUpdateMode.OnPropertyChanged)
        MetricCheckBox.DataBindings.Add("Checked", m_PM, "IsMetric", False, DataSourceUpdateMode.OnPropertyChanged)

        EntityTypeComboBox.DisplayMember = "Name"
        EntityTypeComboBox.DataSource = m_PM.EntityTypes
        EntityTypeComboBox.DataBindings.Add("SelectedIndex", m_PM, "SelectedEntityTypeIndex", False, DataSourceUpdateMode.OnPropertyChanged)

        SingleScenarioRadioButton.DataBindings.Add("Checked", m_PM, "IsAppliedToSingleScenario", False, DataSourceUpdateMode.OnPropertyChanged)
        AllScenariosRadioButton.DataBindings.Add("Checked", m_PM, "IsAppliedToAllScenarios", False, DataSourceUpdateMode.OnPropertyChanged)
        ScenariosInDataRadioButton.DataBindings.Add("Checked", m_PM, "IsAppliedToScenariosInData", False, DataSourceUpdateMode.OnPropertyChanged)
        ScenarioComboBox.DisplayMember = "ScenarioName"
        ScenarioComboBox.DataSource = m_PM.ScenariosList
        ScenarioComboBox.DataBindings.Add("SelectedIndex", m_PM, "SelectedScenarioIndex", False, DataSourceUpdateMode.OnPropertyChanged)
        ScenarioComboBox.Enabled = SingleScenarioRadioButton.Checked

        PreviewDataGridView.DataSource = m_PM.DataPreviewBindingSource
        ' Mono's grid makes its columns only when it is bound, so there it is bound to each new preview table.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then AddHandler m_PM.DataPreviewBindingSource.DataSourceChanged, Sub() PreviewDataGridView.DataSource = m_PM.DataPreviewBindingSource.DataSource

        MappingsDataGridView.AutoGenerateColumns = False
        If Type.GetType("Mono.Runtime") IsNot Nothing Then PropertyColumn.CellTemplate = New PropertyComboBoxCell
        PropertyColumn.DataSource = m_PM.EntityPropertiesList
        PropertyColumn.DisplayMember = "DisplayText"
        PropertyColumn.ValueType = GetType(EntityPropertyInformation)
        MappingsDataGridView.DataSource = m_PM.ColumnMappingsList
    End Sub

    ''' <summary>
    ''' A property cell that turns the text chosen in its list back into the listed property (none
    ''' for text not in the list), as Windows does; Mono's combo cell converts the text to the
    ''' value type and fails, and its editor opens on the last pick instead of the cell's own
    ''' property, so the cell is used on Mono only.
    ''' </summary>
    Private Class PropertyComboBoxCell
        Inherits DataGridViewComboBoxCell
        Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            DataGridView.EditingControl.Text = CStr(initialFormattedValue)
        End Sub
        Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As ComponentModel.TypeConverter, valueTypeConverter As ComponentModel.TypeConverter) As Object
            Return DirectCast(DataSource, IEnumerable(Of EntityPropertyInformation)).FirstOrDefault(Function(p) p.DisplayText = CStr(formattedValue))
        End Function
    End Class

    Private Sub SingleScenarioRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SingleScenarioRadioButton.CheckedChanged
        ' The scenario is chosen only when the data go to a single scenario.
        ScenarioComboBox.Enabled = SingleScenarioRadioButton.Checked
    End Sub

    Private Sub BrowseFileButton_Click(sender As Object, e As EventArgs) Handles BrowseFileButton.Click
        m_PM.BrowseForExcelFile()
    End Sub

    Private Sub SelectRangeButton_Click(sender As Object, e As EventArgs) Handles SelectRangeButton.Click
        m_PM.BrowseForExcelRange()
    End Sub

    Private Sub MappingsDataGridView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles MappingsDataGridView.CurrentCellDirtyStateChanged
        ' A property picked in the combo is committed at once, not when the cell is left.
        If MappingsDataGridView.IsCurrentCellDirty Then MappingsDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub MappingsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles MappingsDataGridView.DataError
        ' Raised while the property list is being rebuilt; the cell shows the new list on the next refresh.
        e.ThrowException = False
    End Sub

    Private Sub SaveTemplateButton_Click(sender As Object, e As EventArgs) Handles SaveTemplateButton.Click
        Try
            Using sfd As New SaveFileDialog With {.Title = "Save column assignments", .Filter = "XML files (*.xml)|*.xml"}
                If sfd.ShowDialog(Me) = DialogResult.OK Then m_PM.WritePropertiesToXML(sfd.FileName)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub LoadTemplateButton_Click(sender As Object, e As EventArgs) Handles LoadTemplateButton.Click
        Try
            Using ofd As New OpenFileDialog With {.Title = "Load column assignments", .Filter = "XML files (*.xml)|*.xml"}
                If ofd.ShowDialog(Me) = DialogResult.OK Then m_PM.ReadPropertiesFromXML(ofd.FileName)
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        ' Each step reports its own errors and undoes what it created, returning False.
        Validate()
        If m_PM.PrepareTableAndScenarioEntities() AndAlso m_PM.MainProcess() AndAlso m_PM.PostProcess() Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton_Renamed.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub LoadEntityPropsFromExcel_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        m_PM.Dispose()
    End Sub
End Class
