<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditRecurrentPaymentForm
    Inherits FUTURE.EditRunEntityForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PaymentNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ParentNodeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CurrencyComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CashFlowComboBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.StartDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.EndDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PerDayTextBox = New System.Windows.Forms.TextBox()
        Me.TermsLabel = New System.Windows.Forms.Label()
        Me.TermsDataGridView = New System.Windows.Forms.DataGridView()
        Me.TermNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RateTypeColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.PerUnitColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FromRateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UpToRateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TermRemarksColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemarksLabel = New System.Windows.Forms.Label()
        Me.RemarksTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 15)
        Me.Label1.Text = "Payment Name"
        Me.PaymentNameTextBox.Location = New System.Drawing.Point(160, 55)
        Me.PaymentNameTextBox.Name = "PaymentNameTextBox"
        Me.PaymentNameTextBox.Size = New System.Drawing.Size(200, 23)
        Me.PaymentNameTextBox.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(12, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 15)
        Me.Label2.Text = "Node"
        Me.ParentNodeComboBox.Location = New System.Drawing.Point(160, 84)
        Me.ParentNodeComboBox.Name = "ParentNodeComboBox"
        Me.ParentNodeComboBox.Size = New System.Drawing.Size(200, 23)
        Me.ParentNodeComboBox.TabIndex = 1
        Me.ParentNodeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label3.Location = New System.Drawing.Point(12, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 15)
        Me.Label3.Text = "Currency"
        Me.CurrencyComboBox.Location = New System.Drawing.Point(160, 113)
        Me.CurrencyComboBox.Name = "CurrencyComboBox"
        Me.CurrencyComboBox.Size = New System.Drawing.Size(200, 23)
        Me.CurrencyComboBox.TabIndex = 2
        Me.CurrencyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label4.Location = New System.Drawing.Point(12, 145)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 15)
        Me.Label4.Text = "Cash Flow"
        Me.CashFlowComboBox.Location = New System.Drawing.Point(160, 142)
        Me.CashFlowComboBox.Name = "CashFlowComboBox"
        Me.CashFlowComboBox.Size = New System.Drawing.Size(200, 23)
        Me.CashFlowComboBox.TabIndex = 3
        Me.CashFlowComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label5.Location = New System.Drawing.Point(12, 174)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(145, 15)
        Me.Label5.Text = "Start Date"
        Me.StartDatePicker.Location = New System.Drawing.Point(160, 171)
        Me.StartDatePicker.Name = "StartDatePicker"
        Me.StartDatePicker.Size = New System.Drawing.Size(200, 23)
        Me.StartDatePicker.TabIndex = 4
        Me.Label6.Location = New System.Drawing.Point(12, 203)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(145, 15)
        Me.Label6.Text = "End Date"
        Me.EndDatePicker.Location = New System.Drawing.Point(160, 200)
        Me.EndDatePicker.Name = "EndDatePicker"
        Me.EndDatePicker.Size = New System.Drawing.Size(200, 23)
        Me.EndDatePicker.TabIndex = 5
        Me.Label7.Location = New System.Drawing.Point(12, 232)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(145, 15)
        Me.Label7.Text = "Payment Per Day"
        Me.PerDayTextBox.Location = New System.Drawing.Point(160, 229)
        Me.PerDayTextBox.Name = "PerDayTextBox"
        Me.PerDayTextBox.Size = New System.Drawing.Size(100, 23)
        Me.PerDayTextBox.TabIndex = 6
        Me.TermsLabel.Location = New System.Drawing.Point(12, 261)
        Me.TermsLabel.Name = "TermsLabel"
        Me.TermsLabel.Size = New System.Drawing.Size(145, 15)
        Me.TermsLabel.Text = "Flow-Rate Terms"
        Me.TermsDataGridView.Location = New System.Drawing.Point(160, 258)
        Me.TermsDataGridView.Name = "TermsDataGridView"
        Me.TermsDataGridView.Size = New System.Drawing.Size(600, 150)
        Me.TermsDataGridView.TabIndex = 7
        Me.TermsDataGridView.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TermsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TermNameColumn, Me.RateTypeColumn, Me.PerUnitColumn, Me.FromRateColumn, Me.UpToRateColumn, Me.TermRemarksColumn})
        Me.TermNameColumn.HeaderText = "Name"
        Me.TermNameColumn.Name = "TermNameColumn"
        Me.RateTypeColumn.HeaderText = "Rate Type"
        Me.RateTypeColumn.Name = "RateTypeColumn"
        Me.PerUnitColumn.HeaderText = "Payment Per Unit"
        Me.PerUnitColumn.Name = "PerUnitColumn"
        Me.FromRateColumn.HeaderText = "Applies From Rate"
        Me.FromRateColumn.Name = "FromRateColumn"
        Me.UpToRateColumn.HeaderText = "Applies Up To Rate"
        Me.UpToRateColumn.Name = "UpToRateColumn"
        Me.TermRemarksColumn.HeaderText = "Remarks"
        Me.TermRemarksColumn.Name = "TermRemarksColumn"
        Me.RemarksLabel.Location = New System.Drawing.Point(12, 419)
        Me.RemarksLabel.Name = "RemarksLabel"
        Me.RemarksLabel.Size = New System.Drawing.Size(145, 15)
        Me.RemarksLabel.Text = "Remarks"
        Me.RemarksTextBox.Location = New System.Drawing.Point(160, 416)
        Me.RemarksTextBox.Name = "RemarksTextBox"
        Me.RemarksTextBox.Size = New System.Drawing.Size(600, 80)
        Me.RemarksTextBox.TabIndex = 8
        Me.RemarksTextBox.Multiline = True
        Me.RemarksTextBox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ClientSize = New System.Drawing.Size(780, 550)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PaymentNameTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ParentNodeComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CurrencyComboBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CashFlowComboBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.StartDatePicker)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.EndDatePicker)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.PerDayTextBox)
        Me.Controls.Add(Me.TermsLabel)
        Me.Controls.Add(Me.TermsDataGridView)
        Me.Controls.Add(Me.RemarksLabel)
        Me.Controls.Add(Me.RemarksTextBox)
        Me.Name = "EditRecurrentPaymentForm"
        Me.Text = "EditRecurrentPaymentForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents PaymentNameTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents ParentNodeComboBox As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents CurrencyComboBox As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents CashFlowComboBox As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents StartDatePicker As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents EndDatePicker As DateTimePicker
    Friend WithEvents Label7 As Label
    Friend WithEvents PerDayTextBox As TextBox
    Friend WithEvents TermsLabel As Label
    Friend WithEvents TermsDataGridView As DataGridView
    Friend WithEvents TermNameColumn As DataGridViewTextBoxColumn
    Friend WithEvents RateTypeColumn As DataGridViewComboBoxColumn
    Friend WithEvents PerUnitColumn As DataGridViewTextBoxColumn
    Friend WithEvents FromRateColumn As DataGridViewTextBoxColumn
    Friend WithEvents UpToRateColumn As DataGridViewTextBoxColumn
    Friend WithEvents TermRemarksColumn As DataGridViewTextBoxColumn
    Friend WithEvents RemarksLabel As Label
    Friend WithEvents RemarksTextBox As TextBox
End Class
