''' <summary>
''' Edits a reporting group: its name, its member wells and nodes with each one's share of
''' production, and its remarks. A reporting group has no scenario properties.
''' </summary>
Friend Class EditReportingGroupForm
    Inherits EditRunEntityForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

        ' hide tabs, not relevant for ReportingGroup
        ScenarioSelection.Enabled = False
        ScenarioSelection.Visible = False
        CopyToAllScenariosButton.Enabled = False
        CopyToAllScenariosButton.Visible = False

        AddHandler GroupNameTextBox.Validating, AddressOf EntityName_Validating
        m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox

    End Sub

    Private ReadOnly Property GUIReportingGroup() As ReportingGroup
        Get
            Return (CType(MyModelEntity, ReportingGroup))
        End Get
    End Property

    ''' <summary>
    ''' Any node or well of the model can be chosen as a member.
    ''' </summary>
    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
        GroupNameTextBox.BackColor = commonPropertiesColor
        ' Rows go before the names they hold, so no row is left with a name not in the list.
        MembersDataGridView.Rows.Clear()
        MemberColumn.Items.Clear()
        MemberColumn.Items.AddRange((From x In ParentModel.GetAllNodesAndWells Select CObj(x.Name)).ToArray)
    End Sub

    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        GroupNameTextBox.Text = GUIReportingGroup.Name
        MembersDataGridView.Rows.Clear()
        For Each Member As KeyValuePair(Of Well, Double) In GUIReportingGroup.Wells
            MembersDataGridView.Rows.Add(Member.Key.Name, Member.Value)
        Next
        For Each Member As KeyValuePair(Of Node, Double) In GUIReportingGroup.Nodes
            MembersDataGridView.Rows.Add(Member.Key.Name, Member.Value)
        Next
    End Sub

    ''' <summary>
    ''' Written when focus leaves the table: members no longer listed are removed, and each listed
    ''' one is added or given its share (1 when the share is left empty).
    ''' </summary>
    Private Sub MembersDataGridView_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MembersDataGridView.Validated
        Try
            If m_ReadingFormDataFromEntity OrElse MyModelEntity Is Nothing Then Exit Sub

            Dim Members As New Dictionary(Of EntityInModel, Double)
            For Each Row As DataGridViewRow In MembersDataGridView.Rows
                If Row.IsNewRow OrElse Row.Cells(0).Value Is Nothing Then Continue For
                Dim Share As Double = 1
                If Row.Cells(1).Value IsNot Nothing AndAlso CStr(Row.Cells(1).Value).Trim <> "" Then Share = CDbl(Row.Cells(1).Value)
                Members(ParentModel.NodeFoundFromName(CStr(Row.Cells(0).Value), True, True)) = Share
            Next

            With GUIReportingGroup
                For Each OldMember As EntityInModel In .Wells.Keys.Cast(Of EntityInModel).Concat(.Nodes.Keys).ToList
                    If Not Members.ContainsKey(OldMember) Then .RemoveEntity(OldMember)
                Next
                For Each Member As KeyValuePair(Of EntityInModel, Double) In Members
                    .AddOrUpdateEntity(Member.Key, Member.Value)
                Next
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
