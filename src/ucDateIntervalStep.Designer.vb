<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDateIntervalStep
    Inherits System.Windows.Forms.UserControl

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
        Me.dgvTimeStepCollection = New System.Windows.Forms.DataGridView()
        Me.StartDateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndDateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StepLengthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StepUnitColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.SubstepsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvTimeStepCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvTimeStepCollection
        '
        Me.dgvTimeStepCollection.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvTimeStepCollection.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvTimeStepCollection.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTimeStepCollection.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StartDateColumn, Me.EndDateColumn, Me.StepLengthColumn, Me.StepUnitColumn, Me.SubstepsColumn})
        Me.dgvTimeStepCollection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvTimeStepCollection.Location = New System.Drawing.Point(0, 0)
        Me.dgvTimeStepCollection.Name = "dgvTimeStepCollection"
        Me.dgvTimeStepCollection.RowHeadersWidth = 24
        Me.dgvTimeStepCollection.Size = New System.Drawing.Size(437, 146)
        Me.dgvTimeStepCollection.TabIndex = 0
        '
        'StartDateColumn
        '
        Me.StartDateColumn.HeaderText = "Start date"
        Me.StartDateColumn.Name = "StartDateColumn"
        Me.StartDateColumn.ValueType = GetType(Date)
        Me.StartDateColumn.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
        '
        'EndDateColumn
        '
        Me.EndDateColumn.HeaderText = "End date"
        Me.EndDateColumn.Name = "EndDateColumn"
        Me.EndDateColumn.ValueType = GetType(Date)
        '
        'StepLengthColumn
        '
        Me.StepLengthColumn.HeaderText = "Step length"
        Me.StepLengthColumn.Name = "StepLengthColumn"
        Me.StepLengthColumn.ValueType = GetType(Double)
        '
        'StepUnitColumn
        '
        Me.StepUnitColumn.HeaderText = "Step unit"
        Me.StepUnitColumn.Items.AddRange(New Object() {"Day", "Month", "Year"})
        Me.StepUnitColumn.Name = "StepUnitColumn"
        '
        'SubstepsColumn
        '
        Me.SubstepsColumn.HeaderText = "Substeps per step"
        Me.SubstepsColumn.Name = "SubstepsColumn"
        Me.SubstepsColumn.ValueType = GetType(Integer)
        '
        'ucDateIntervalStep
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvTimeStepCollection)
        Me.Name = "ucDateIntervalStep"
        Me.Size = New System.Drawing.Size(437, 146)
        CType(Me.dgvTimeStepCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgvTimeStepCollection As DataGridView
    Friend WithEvents StartDateColumn As DataGridViewTextBoxColumn
    Friend WithEvents EndDateColumn As DataGridViewTextBoxColumn
    Friend WithEvents StepLengthColumn As DataGridViewTextBoxColumn
    Friend WithEvents StepUnitColumn As DataGridViewComboBoxColumn
    Friend WithEvents SubstepsColumn As DataGridViewTextBoxColumn
End Class
