''' <summary>
''' Edits a recurrent payment: the node it follows, and for the active scenario its cash flow,
''' currency, dates, fixed amount per day and flow-rate terms (rates in field units).
''' </summary>
Friend Class EditRecurrentPaymentForm
    Inherits EditRunEntityForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

        AddHandler PaymentNameTextBox.Validating, AddressOf EntityName_Validating
        m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox
        RateTypeColumn.Items.AddRange([Enum].GetNames(GetType(FlowRatePaymentTerm.FlowRateTypes)))

    End Sub

    Private ReadOnly Property GUIPayment() As RecurrentPayment
        Get
            Return (CType(MyModelEntity, RecurrentPayment))
        End Get
    End Property

    Private ReadOnly Property PaymentProperties() As RecurrentPaymentProperties
        Get
            Return (CType(MyScenarioEntity, RecurrentPaymentProperties))
        End Get
    End Property

    ''' <summary>
    ''' The node, currency and cash-flow lists are rebuilt for each entity.
    ''' </summary>
    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
        PaymentNameTextBox.BackColor = commonPropertiesColor
        ParentNodeComboBox.BackColor = commonPropertiesColor

        ParentNodeComboBox.Items.Clear()
        ParentNodeComboBox.Items.AddRange((From x In ParentModel.GetAllNodesAndWells Select CObj(x.Name)).ToArray)
        CurrencyComboBox.Items.Clear()
        CurrencyComboBox.Items.AddRange(ParentModel.Currencies.ToArray)
        CashFlowComboBox.Items.Clear()
        CashFlowComboBox.Items.AddRange(ParentModel.CashFlows.ToArray)
    End Sub

    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        PaymentNameTextBox.Text = GUIPayment.Name
        ParentNodeComboBox.SelectedItem = GetEntityNameOrDefault(GUIPayment.ParentNode)
        With PaymentProperties
            CurrencyComboBox.SelectedItem = .CurrencyUnit
            CashFlowComboBox.SelectedItem = .CashFlowName
            ' The pickers cannot show the open-ended defaults, so those are shown at the picker limits.
            StartDatePicker.Value = If(.StartDate < StartDatePicker.MinDate, StartDatePicker.MinDate, .StartDate)
            EndDatePicker.Value = If(.EndDate > EndDatePicker.MaxDate, EndDatePicker.MaxDate, .EndDate)
            PerDayTextBox.Text = .PerDayTerm.ToString
            TermsDataGridView.Rows.Clear()
            For Each Term As FlowRatePaymentTerm In .FlowRatePaymentTerms
                TermsDataGridView.Rows.Add(Term.Name, Term.RateType.ToString, Term.PaymentPerUnit, RateText(Term.AppliesFromRate), RateText(Term.AppliesUpToRate), Term.Remarks)
            Next
        End With
    End Sub

    ''' <summary>
    ''' An unset (NaN) rate limit shows as an empty cell, and an empty cell reads back as NaN.
    ''' </summary>
    Private Shared Function RateText(ByVal Rate As Double) As String
        If Double.IsNaN(Rate) Then Return ""
        Return Rate.ToString
    End Function

    Private Shared Function CellValue(ByVal Value As Object) As Double
        If Value Is Nothing OrElse CStr(Value).Trim = "" Then Return Double.NaN
        Return CDbl(Value)
    End Function

    ''' <summary>
    ''' Only the sender's own value is written, so one change never rewrites the others.
    ''' </summary>
    Private Sub ControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParentNodeComboBox.SelectionChangeCommitted, CurrencyComboBox.SelectionChangeCommitted, CashFlowComboBox.SelectionChangeCommitted, StartDatePicker.ValueChanged, EndDatePicker.ValueChanged, PerDayTextBox.Validating, TermsDataGridView.Validated
        Try
            If m_ReadingFormDataFromEntity OrElse MyModelEntity Is Nothing Then Exit Sub

            With PaymentProperties
                If sender Is ParentNodeComboBox Then
                    GUIPayment.ParentNode = ParentModel.NodeFoundFromName(CStr(ParentNodeComboBox.SelectedItem), True)
                ElseIf sender Is CurrencyComboBox Then
                    .CurrencyUnit = CStr(CurrencyComboBox.SelectedItem)
                ElseIf sender Is CashFlowComboBox Then
                    .CashFlowName = CStr(CashFlowComboBox.SelectedItem)
                ElseIf sender Is StartDatePicker Then
                    .StartDate = StartDatePicker.Value.Date
                ElseIf sender Is EndDatePicker Then
                    .EndDate = EndDatePicker.Value.Date
                ElseIf sender Is PerDayTextBox Then
                    .PerDayTerm = CDbl(PerDayTextBox.Text)
                ElseIf sender Is TermsDataGridView Then
                    WriteTermsFromGrid()
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Row i updates the i-th term; extra rows add terms, and terms beyond the last row are removed.
    ''' </summary>
    Private Sub WriteTermsFromGrid()
        Dim Terms As List(Of FlowRatePaymentTerm) = PaymentProperties.FlowRatePaymentTerms
        Dim Index As Integer = 0
        For Each Row As DataGridViewRow In TermsDataGridView.Rows
            If Row.IsNewRow Then Continue For
            Dim Term As FlowRatePaymentTerm
            If Index < Terms.Count Then
                Term = Terms(Index)
            Else
                Term = New FlowRatePaymentTerm(PaymentProperties)
            End If
            If Row.Cells(0).Value IsNot Nothing Then Term.Name = CStr(Row.Cells(0).Value)
            If Row.Cells(1).Value IsNot Nothing Then Term.RateType = CType([Enum].Parse(GetType(FlowRatePaymentTerm.FlowRateTypes), CStr(Row.Cells(1).Value)), FlowRatePaymentTerm.FlowRateTypes)
            If Not Double.IsNaN(CellValue(Row.Cells(2).Value)) Then Term.PaymentPerUnit = CellValue(Row.Cells(2).Value)
            Term.AppliesFromRate = CellValue(Row.Cells(3).Value)
            Term.AppliesUpToRate = CellValue(Row.Cells(4).Value)
            Term.Remarks = If(CStr(Row.Cells(5).Value), "")
            Index += 1
        Next
        Terms.RemoveRange(Index, Terms.Count - Index)
    End Sub

End Class
