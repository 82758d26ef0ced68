<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFutureBaseChart
    Inherits FutureGUIDockableControl

    'NOTE: This Form overrides dispose to clean up the component list.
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

    Public ToolTip1 As ToolTip
    Public WithEvents TeeEditorCommand1 As Button
    Public WithEvents CommandExitWindow As Button
    Public WithEvents ModelNamesLabel As Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.TeeEditorCommand1 = New System.Windows.Forms.Button()
        Me.CommandExitWindow = New System.Windows.Forms.Button()
        Me.ModelNamesLabel = New System.Windows.Forms.Label()
        Me.NextEntityButton = New System.Windows.Forms.Button()
        Me.PreviousEntityButton = New System.Windows.Forms.Button()
        Me.LegendFilter1 = New FUTURE.Charting.LegendFilter()
        Me.BasePanel = New System.Windows.Forms.Panel()
        Me.DerivedFormsPanel = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BasePanel.SuspendLayout()
        Me.DerivedFormsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        '
        'SSTab1
        '
        Me.SSTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SSTab1.HotTrack = True
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(0, 25)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(823, 302)
        Me.SSTab1.TabIndex = 1
        '
        'TeeEditorCommand1
        '
        Me.TeeEditorCommand1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.TeeEditorCommand1.AutoSize = True
        Me.TeeEditorCommand1.Location = New System.Drawing.Point(12, 20)
        Me.TeeEditorCommand1.Name = "TeeEditorCommand1"
        Me.TeeEditorCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TeeEditorCommand1.Size = New System.Drawing.Size(81, 25)
        Me.TeeEditorCommand1.TabIndex = 2
        Me.TeeEditorCommand1.Text = "Edit Chart"
        '
        'CommandExitWindow
        '
        Me.CommandExitWindow.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CommandExitWindow.AutoSize = True
        Me.CommandExitWindow.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CommandExitWindow.Location = New System.Drawing.Point(359, 20)
        Me.CommandExitWindow.Name = "CommandExitWindow"
        Me.CommandExitWindow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandExitWindow.Size = New System.Drawing.Size(105, 25)
        Me.CommandExitWindow.TabIndex = 4
        Me.CommandExitWindow.Text = "Exit Window"
        '
        'ModelNamesLabel
        '
        Me.ModelNamesLabel.AutoEllipsis = True
        Me.ModelNamesLabel.AutoSize = True
        Me.ModelNamesLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ModelNamesLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.ModelNamesLabel.Location = New System.Drawing.Point(0, 0)
        Me.ModelNamesLabel.Name = "ModelNamesLabel"
        Me.ModelNamesLabel.Padding = New System.Windows.Forms.Padding(5)
        Me.ModelNamesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ModelNamesLabel.Size = New System.Drawing.Size(57, 25)
        Me.ModelNamesLabel.TabIndex = 0
        Me.ModelNamesLabel.Text = "Models"
        '
        'NextEntityButton
        '
        Me.NextEntityButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextEntityButton.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.NextEntityButton.Location = New System.Drawing.Point(775, 9)
        Me.NextEntityButton.Margin = New System.Windows.Forms.Padding(1)
        Me.NextEntityButton.Name = "NextEntityButton"
        Me.NextEntityButton.Size = New System.Drawing.Size(38, 38)
        Me.NextEntityButton.TabIndex = 7
        Me.NextEntityButton.Text = "►"
        Me.NextEntityButton.UseVisualStyleBackColor = True
        Me.NextEntityButton.Visible = False
        '
        'PreviousEntityButton
        '
        Me.PreviousEntityButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviousEntityButton.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.PreviousEntityButton.Location = New System.Drawing.Point(735, 9)
        Me.PreviousEntityButton.Margin = New System.Windows.Forms.Padding(1)
        Me.PreviousEntityButton.Name = "PreviousEntityButton"
        Me.PreviousEntityButton.Size = New System.Drawing.Size(38, 38)
        Me.PreviousEntityButton.TabIndex = 6
        Me.PreviousEntityButton.Text = "◄"
        Me.PreviousEntityButton.UseVisualStyleBackColor = True
        Me.PreviousEntityButton.Visible = False
        '
        'LegendFilter1
        '
        Me.LegendFilter1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LegendFilter1.AutoSize = True
        Me.LegendFilter1.Location = New System.Drawing.Point(484, 16)
        Me.LegendFilter1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.LegendFilter1.Name = "LegendFilter1"
        Me.LegendFilter1.SelectedIndex = -1
        Me.LegendFilter1.Size = New System.Drawing.Size(248, 31)
        Me.LegendFilter1.TabIndex = 5
        Me.LegendFilter1.Visible = False
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.TeeEditorCommand1)
        Me.BasePanel.Controls.Add(Me.NextEntityButton)
        Me.BasePanel.Controls.Add(Me.PreviousEntityButton)
        Me.BasePanel.Controls.Add(Me.CommandExitWindow)
        Me.BasePanel.Controls.Add(Me.LegendFilter1)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BasePanel.Location = New System.Drawing.Point(0, 403)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(823, 57)
        Me.BasePanel.TabIndex = 8
        '
        'DerivedFormsPanel
        '
        Me.DerivedFormsPanel.Controls.Add(Me.Label1)
        Me.DerivedFormsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DerivedFormsPanel.Location = New System.Drawing.Point(0, 327)
        Me.DerivedFormsPanel.Name = "DerivedFormsPanel"
        Me.DerivedFormsPanel.Size = New System.Drawing.Size(823, 76)
        Me.DerivedFormsPanel.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(479, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(337, 30)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Use this panel for additional controls required by derived form," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "or hide it if not needed."
        Me.Label1.Visible = False
        '
        'frmFutureBaseChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.ClientSize = New System.Drawing.Size(823, 460)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.ModelNamesLabel)
        Me.Controls.Add(Me.DerivedFormsPanel)
        Me.Controls.Add(Me.BasePanel)
        Me.Location = New System.Drawing.Point(4, 30)
        Me.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Name = "frmFutureBaseChart"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Profiles"
        Me.BasePanel.ResumeLayout(False)
        Me.BasePanel.PerformLayout()
        Me.DerivedFormsPanel.ResumeLayout(False)
        Me.DerivedFormsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BasePanel As Panel
    Protected WithEvents Label1 As Label
    Protected WithEvents SSTab1 As TabControl
    Protected WithEvents DerivedFormsPanel As Panel
    Friend WithEvents LegendFilter1 As Charting.LegendFilter
    Friend WithEvents NextEntityButton As Button
    Friend WithEvents PreviousEntityButton As Button
End Class
