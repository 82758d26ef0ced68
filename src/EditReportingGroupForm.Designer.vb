<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditReportingGroupForm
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
        Me.GroupNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MembersDataGridView = New System.Windows.Forms.DataGridView()
        Me.MemberColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ShareColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RemarksTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 15)
        Me.Label1.Text = "Group Name"
        Me.GroupNameTextBox.Location = New System.Drawing.Point(160, 13)
        Me.GroupNameTextBox.Name = "GroupNameTextBox"
        Me.GroupNameTextBox.Size = New System.Drawing.Size(250, 23)
        Me.GroupNameTextBox.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 15)
        Me.Label2.Text = "Members"
        Me.MembersDataGridView.Location = New System.Drawing.Point(160, 42)
        Me.MembersDataGridView.Name = "MembersDataGridView"
        Me.MembersDataGridView.Size = New System.Drawing.Size(420, 200)
        Me.MembersDataGridView.TabIndex = 1
        Me.MembersDataGridView.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.MembersDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MemberColumn, Me.ShareColumn})
        Me.MemberColumn.HeaderText = "Well or Node"
        Me.MemberColumn.Name = "MemberColumn"
        Me.MemberColumn.Width = 250
        Me.ShareColumn.HeaderText = "Share of Production"
        Me.ShareColumn.Name = "ShareColumn"
        Me.Label3.Location = New System.Drawing.Point(12, 251)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 15)
        Me.Label3.Text = "Remarks"
        Me.RemarksTextBox.Location = New System.Drawing.Point(160, 248)
        Me.RemarksTextBox.Name = "RemarksTextBox"
        Me.RemarksTextBox.Size = New System.Drawing.Size(420, 80)
        Me.RemarksTextBox.TabIndex = 2
        Me.RemarksTextBox.Multiline = True
        Me.RemarksTextBox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ClientSize = New System.Drawing.Size(595, 385)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupNameTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MembersDataGridView)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.RemarksTextBox)
        Me.Name = "EditReportingGroupForm"
        Me.Text = "EditReportingGroupForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents GroupNameTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents MembersDataGridView As DataGridView
    Friend WithEvents MemberColumn As DataGridViewComboBoxColumn
    Friend WithEvents ShareColumn As DataGridViewTextBoxColumn
    Friend WithEvents Label3 As Label
    Friend WithEvents RemarksTextBox As TextBox
End Class
