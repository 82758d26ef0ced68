<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class workSequenceViewControl
    Inherits ModelViewControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WorkSequencesDataGridView = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartDateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LastCompletionDateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalCostColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.WorkSequencesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WorkSequencesDataGridView
        '
        Me.WorkSequencesDataGridView.AllowUserToAddRows = False
        Me.WorkSequencesDataGridView.AllowUserToDeleteRows = False
        Me.WorkSequencesDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.WorkSequencesDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.WorkSequencesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WorkSequencesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.StartDateColumn, Me.LastCompletionDateColumn, Me.TotalCostColumn})
        Me.WorkSequencesDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkSequencesDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.WorkSequencesDataGridView.Name = "WorkSequencesDataGridView"
        Me.WorkSequencesDataGridView.ReadOnly = True
        Me.WorkSequencesDataGridView.RowHeadersVisible = False
        Me.WorkSequencesDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.WorkSequencesDataGridView.Size = New System.Drawing.Size(600, 400)
        Me.WorkSequencesDataGridView.TabIndex = 0
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Work Sequence"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.ReadOnly = True
        '
        'StartDateColumn
        '
        Me.StartDateColumn.HeaderText = "Start Date"
        Me.StartDateColumn.Name = "StartDateColumn"
        Me.StartDateColumn.ReadOnly = True
        '
        'LastCompletionDateColumn
        '
        Me.LastCompletionDateColumn.HeaderText = "Last Completion Date"
        Me.LastCompletionDateColumn.Name = "LastCompletionDateColumn"
        Me.LastCompletionDateColumn.ReadOnly = True
        '
        'TotalCostColumn
        '
        Me.TotalCostColumn.HeaderText = "Total Cost"
        Me.TotalCostColumn.Name = "TotalCostColumn"
        Me.TotalCostColumn.ReadOnly = True
        '
        'workSequenceViewControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WorkSequencesDataGridView)
        Me.Name = "workSequenceViewControl"
        Me.Size = New System.Drawing.Size(600, 400)
        CType(Me.WorkSequencesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WorkSequencesDataGridView As DataGridView
    Friend WithEvents NameColumn As DataGridViewTextBoxColumn
    Friend WithEvents StartDateColumn As DataGridViewTextBoxColumn
    Friend WithEvents LastCompletionDateColumn As DataGridViewTextBoxColumn
    Friend WithEvents TotalCostColumn As DataGridViewTextBoxColumn
End Class
