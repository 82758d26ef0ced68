''' <summary>
''' Edits a categorisation: its name, the kind of entity it applies to, whether it shows in the
''' approval manager, and its list of categories. A categorisation has no scenario properties.
''' </summary>
Friend Class EditCategorisationForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' The kinds of entity a categorisation can apply to, in the order of AppliesToComboBox.
    ''' </summary>
    Private Shared ReadOnly AppliesToTypes As Type() = {GetType(Well), GetType(Node), GetType(Reservoir), GetType(HCField)}

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

        ' hide tabs, not relevant for Categorisation
        ScenarioSelection.Enabled = False
        ScenarioSelection.Visible = False
        CopyToAllScenariosButton.Enabled = False
        CopyToAllScenariosButton.Visible = False

        AddHandler CategorisationNameTextBox.Validating, AddressOf EntityName_Validating
        m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox
        AppliesToComboBox.Items.AddRange((From x In AppliesToTypes Select CObj(x.Name)).ToArray)

    End Sub

    Private ReadOnly Property GUICategorisation() As Categorisation
        Get
            Return (CType(MyModelEntity, Categorisation))
        End Get
    End Property

    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
        CategorisationNameTextBox.BackColor = commonPropertiesColor
    End Sub

    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        With GUICategorisation
            CategorisationNameTextBox.Text = .Name
            AppliesToComboBox.SelectedIndex = Array.IndexOf(AppliesToTypes, .AppliesToType)
            ApprovalManagerCheckBox.Checked = .IsInApprovalManager
            CategoriesDataGridView.Rows.Clear()
            For Each Category As Category In .Categories
                CategoriesDataGridView.Rows.Add(Category.Name)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Only the sender's own value is written. Changing the kind of entity clears every entity's
    ''' category in this categorisation.
    ''' </summary>
    Private Sub ControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AppliesToComboBox.SelectionChangeCommitted, ApprovalManagerCheckBox.CheckedChanged, CategoriesDataGridView.Validated
        Try
            If m_ReadingFormDataFromEntity OrElse MyModelEntity Is Nothing Then Exit Sub

            With GUICategorisation
                If sender Is AppliesToComboBox Then
                    .AppliesToType = AppliesToTypes(AppliesToComboBox.SelectedIndex)
                ElseIf sender Is ApprovalManagerCheckBox Then
                    .IsInApprovalManager = ApprovalManagerCheckBox.Checked
                ElseIf sender Is CategoriesDataGridView Then
                    WriteCategoriesFromGrid()
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Row i renames the i-th category; extra rows add categories, and categories beyond the last
    ''' row are deleted.
    ''' </summary>
    Private Sub WriteCategoriesFromGrid()
        Dim Categories As List(Of Category) = GUICategorisation.Categories
        Dim Index As Integer = 0
        For Each Row As DataGridViewRow In CategoriesDataGridView.Rows
            If Row.IsNewRow OrElse Row.Cells(0).Value Is Nothing Then Continue For
            Dim NameOfCategory As String = CStr(Row.Cells(0).Value)
            If Index < Categories.Count Then
                If Categories(Index).Name <> NameOfCategory Then Categories(Index).Name = NameOfCategory
            Else
                Dim NewCategory As New Category(GUICategorisation, NameOfCategory)
            End If
            Index += 1
        Next
        For Each ExtraCategory As Category In Categories.GetRange(Index, Categories.Count - Index)
            ExtraCategory.Delete(Nothing)
        Next
    End Sub

End Class
