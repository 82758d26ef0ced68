<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadRSMData
    Inherits LoadProductionTable

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoadRSMData))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SelectAllButton = New System.Windows.Forms.Button
        Me.EntitiesListBox = New System.Windows.Forms.ListBox
        Me.EntitiesLabel = New System.Windows.Forms.Label
        Me.RSMBrowseButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.RSMTextBox = New System.Windows.Forms.TextBox
        Me.sourceUnitsFrame.SuspendLayout()
        Me.TypeOfDataFrame.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'sourceUnitsFrame
        '
        Me.sourceUnitsFrame.Location = New System.Drawing.Point(0, 235)
        Me.sourceUnitsFrame.Size = New System.Drawing.Size(588, 47)
        '
        'TypeOfDataFrame
        '
        Me.TypeOfDataFrame.Location = New System.Drawing.Point(0, 188)
        Me.TypeOfDataFrame.Size = New System.Drawing.Size(588, 47)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SelectAllButton)
        Me.GroupBox1.Controls.Add(Me.EntitiesListBox)
        Me.GroupBox1.Controls.Add(Me.EntitiesLabel)
        Me.GroupBox1.Controls.Add(Me.RSMBrowseButton)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.RSMTextBox)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.MinimumSize = New System.Drawing.Size(588, 271)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(588, 271)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "RSM File to Load"
        '
        'SelectAllButton
        '
        Me.SelectAllButton.Enabled = False
        Me.SelectAllButton.Location = New System.Drawing.Point(44, 119)
        Me.SelectAllButton.Name = "SelectAllButton"
        Me.SelectAllButton.Size = New System.Drawing.Size(75, 23)
        Me.SelectAllButton.TabIndex = 5
        Me.SelectAllButton.Text = "Select All"
        Me.SelectAllButton.UseVisualStyleBackColor = True
        '
        'EntitiesListBox
        '
        Me.EntitiesListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.EntitiesListBox.Enabled = False
        Me.EntitiesListBox.FormattingEnabled = True
        Me.EntitiesListBox.Location = New System.Drawing.Point(125, 45)
        Me.EntitiesListBox.Name = "EntitiesListBox"
        Me.EntitiesListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.EntitiesListBox.Size = New System.Drawing.Size(376, 199)
        Me.EntitiesListBox.Sorted = True
        Me.EntitiesListBox.TabIndex = 4
        '
        'EntitiesLabel
        '
        Me.EntitiesLabel.Enabled = False
        Me.EntitiesLabel.Location = New System.Drawing.Point(6, 47)
        Me.EntitiesLabel.Name = "EntitiesLabel"
        Me.EntitiesLabel.Size = New System.Drawing.Size(113, 69)
        Me.EntitiesLabel.TabIndex = 3
        Me.EntitiesLabel.Text = "Select Entities to Import" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Use 'Ctrl' and mouse for multip" & _
            "le selections)"
        '
        'RSMBrowseButton
        '
        Me.RSMBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RSMBrowseButton.AutoSize = True
        Me.RSMBrowseButton.Location = New System.Drawing.Point(512, 19)
        Me.RSMBrowseButton.Name = "RSMBrowseButton"
        Me.RSMBrowseButton.Size = New System.Drawing.Size(64, 23)
        Me.RSMBrowseButton.TabIndex = 2
        Me.RSMBrowseButton.Text = "Browse..."
        Me.RSMBrowseButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "RSM File"
        '
        'RSMTextBox
        '
        Me.RSMTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RSMTextBox.Location = New System.Drawing.Point(125, 21)
        Me.RSMTextBox.Name = "RSMTextBox"
        Me.RSMTextBox.Size = New System.Drawing.Size(376, 22)
        Me.RSMTextBox.TabIndex = 0
        '
        'LoadRSMData
        '
        Me.ClientSize = New System.Drawing.Size(588, 631)
        Me.Controls.Add(Me.GroupBox1)
        Me.MinimumSize = New System.Drawing.Size(600, 750)
        Me.Name = "LoadRSMData"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Import Reservoir Simulation Model (RSM) Output File"
        Me.sourceUnitsFrame.ResumeLayout(False)
        Me.sourceUnitsFrame.PerformLayout()
        Me.TypeOfDataFrame.ResumeLayout(False)
        Me.TypeOfDataFrame.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RSMTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RSMBrowseButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EntitiesLabel As System.Windows.Forms.Label
    Friend WithEvents EntitiesListBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectAllButton As System.Windows.Forms.Button
End Class
