<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditCategorisationForm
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
        Me.CategorisationNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AppliesToComboBox = New System.Windows.Forms.ComboBox()
        Me.ApprovalManagerCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CategoriesDataGridView = New System.Windows.Forms.DataGridView()
        Me.CategoryColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RemarksTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 15)
        Me.Label1.Text = "Categorisation Name"
        Me.CategorisationNameTextBox.Location = New System.Drawing.Point(160, 13)
        Me.CategorisationNameTextBox.Name = "CategorisationNameTextBox"
        Me.CategorisationNameTextBox.Size = New System.Drawing.Size(250, 23)
        Me.CategorisationNameTextBox.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 15)
        Me.Label2.Text = "Applies To"
        Me.AppliesToComboBox.Location = New System.Drawing.Point(160, 42)
        Me.AppliesToComboBox.Name = "AppliesToComboBox"
        Me.AppliesToComboBox.Size = New System.Drawing.Size(250, 23)
        Me.AppliesToComboBox.TabIndex = 1
        Me.AppliesToComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ApprovalManagerCheckBox.Location = New System.Drawing.Point(160, 71)
        Me.ApprovalManagerCheckBox.Name = "ApprovalManagerCheckBox"
        Me.ApprovalManagerCheckBox.Size = New System.Drawing.Size(250, 23)
        Me.ApprovalManagerCheckBox.TabIndex = 2
        Me.ApprovalManagerCheckBox.Text = "Show in approval manager"
        Me.Label3.Location = New System.Drawing.Point(12, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 15)
        Me.Label3.Text = "Categories"
        Me.CategoriesDataGridView.Location = New System.Drawing.Point(160, 100)
        Me.CategoriesDataGridView.Name = "CategoriesDataGridView"
        Me.CategoriesDataGridView.Size = New System.Drawing.Size(420, 160)
        Me.CategoriesDataGridView.TabIndex = 3
        Me.CategoriesDataGridView.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CategoriesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CategoryColumn})
        Me.CategoryColumn.HeaderText = "Category"
        Me.CategoryColumn.Name = "CategoryColumn"
        Me.CategoryColumn.Width = 300
        Me.Label4.Location = New System.Drawing.Point(12, 269)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 15)
        Me.Label4.Text = "Remarks"
        Me.RemarksTextBox.Location = New System.Drawing.Point(160, 266)
        Me.RemarksTextBox.Name = "RemarksTextBox"
        Me.RemarksTextBox.Size = New System.Drawing.Size(420, 80)
        Me.RemarksTextBox.TabIndex = 4
        Me.RemarksTextBox.Multiline = True
        Me.RemarksTextBox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ClientSize = New System.Drawing.Size(595, 400)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CategorisationNameTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AppliesToComboBox)
        Me.Controls.Add(Me.ApprovalManagerCheckBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CategoriesDataGridView)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.RemarksTextBox)
        Me.Name = "EditCategorisationForm"
        Me.Text = "EditCategorisationForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents CategorisationNameTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents AppliesToComboBox As ComboBox
    Friend WithEvents ApprovalManagerCheckBox As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents CategoriesDataGridView As DataGridView
    Friend WithEvents CategoryColumn As DataGridViewTextBoxColumn
    Friend WithEvents Label4 As Label
    Friend WithEvents RemarksTextBox As TextBox
End Class
