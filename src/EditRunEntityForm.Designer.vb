<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditRunEntityForm
	Inherits FUTURE.FormWithScenarioSelection

	'Form overrides dispose to clean up the component list.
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
		components = New System.ComponentModel.Container
		OK_Button = New System.Windows.Forms.Button
		DeleteButton = New System.Windows.Forms.Button
		Cancel_Button = New System.Windows.Forms.Button
		ButtonsPanel = New System.Windows.Forms.Panel
		RestoreFromBackupCombo = New System.Windows.Forms.ComboBox
		CancelCombo = New System.Windows.Forms.ComboBox
		RestoreFromBackUpButton = New System.Windows.Forms.Button
		NextEntityButton = New System.Windows.Forms.Button
		NavigationContextMenu = New System.Windows.Forms.ContextMenuStrip(components)
		PreviousEntityButton = New System.Windows.Forms.Button
		CopyToAllScenariosButton = New System.Windows.Forms.Button
		ToolTip1 = New System.Windows.Forms.ToolTip(components)
		ButtonsPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'OK_Button
		'
		OK_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		OK_Button.AutoSize = True
		OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
		OK_Button.Location = New System.Drawing.Point(228, 14)
		OK_Button.Name = "OK_Button"
		OK_Button.Size = New System.Drawing.Size(65, 25)
		OK_Button.TabIndex = 1
		OK_Button.Text = "OK"
		OK_Button.UseVisualStyleBackColor = True
		'
		'DeleteButton
		'
		DeleteButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		DeleteButton.AutoSize = True
		DeleteButton.DialogResult = System.Windows.Forms.DialogResult.OK
		DeleteButton.Location = New System.Drawing.Point(299, 14)
		DeleteButton.Name = "DeleteButton"
		DeleteButton.Size = New System.Drawing.Size(65, 25)
		DeleteButton.TabIndex = 2
		DeleteButton.Text = "Delete"
		DeleteButton.UseVisualStyleBackColor = True
		'
		'Cancel_Button
		'
		Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Cancel_Button.AutoSize = True
		' No DialogResult here: Mono raises FormClosing inside that setter, before the Click handler marks the cancel.
		Cancel_Button.Location = New System.Drawing.Point(370, 14)
		Cancel_Button.Name = "Cancel_Button"
		Cancel_Button.Size = New System.Drawing.Size(59, 25)
		Cancel_Button.TabIndex = 3
		Cancel_Button.Text = "Cancel"
		Cancel_Button.UseVisualStyleBackColor = True
		'
		'ButtonsPanel
		'
		ButtonsPanel.Controls.Add(RestoreFromBackupCombo)
		ButtonsPanel.Controls.Add(CancelCombo)
		ButtonsPanel.Controls.Add(RestoreFromBackUpButton)
		ButtonsPanel.Controls.Add(NextEntityButton)
		ButtonsPanel.Controls.Add(DeleteButton)
		ButtonsPanel.Controls.Add(PreviousEntityButton)
		ButtonsPanel.Controls.Add(CopyToAllScenariosButton)
		ButtonsPanel.Controls.Add(Cancel_Button)
		ButtonsPanel.Controls.Add(OK_Button)
		ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		ButtonsPanel.Location = New System.Drawing.Point(0, 234)
		ButtonsPanel.Name = "ButtonsPanel"
		ButtonsPanel.Size = New System.Drawing.Size(595, 49)
		ButtonsPanel.TabIndex = 1
		'
		'RestoreFromBackupCombo
		'
		RestoreFromBackupCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		RestoreFromBackupCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		RestoreFromBackupCombo.DropDownWidth = 220
		RestoreFromBackupCombo.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		RestoreFromBackupCombo.IntegralHeight = False
		RestoreFromBackupCombo.ItemHeight = 32
		RestoreFromBackupCombo.Items.AddRange(New Object() {"ok4", "ljk"})
		RestoreFromBackupCombo.Location = New System.Drawing.Point(193, 6)
		RestoreFromBackupCombo.Name = "RestoreFromBackupCombo"
		RestoreFromBackupCombo.Size = New System.Drawing.Size(20, 40)
		RestoreFromBackupCombo.TabIndex = 7
		'
		'CancelCombo
		'
		CancelCombo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		CancelCombo.BackColor = System.Drawing.SystemColors.Control
		CancelCombo.DropDownWidth = 300
		CancelCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		CancelCombo.IntegralHeight = False
		CancelCombo.ItemHeight = 15
		CancelCombo.Items.AddRange(New Object() {"Undo edits on current item and exit", "Undo edits on current item without exiting", "Undo all edits and exit", "Undo all edits, reset default layouts and exit"})
		CancelCombo.Location = New System.Drawing.Point(435, 16)
		CancelCombo.Name = "CancelCombo"
		CancelCombo.Size = New System.Drawing.Size(18, 23)
		CancelCombo.TabIndex = 6
		'
		'RestoreFromBackUpButton
		'
		RestoreFromBackUpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		RestoreFromBackUpButton.Location = New System.Drawing.Point(98, 6)
		RestoreFromBackUpButton.Name = "RestoreFromBackUpButton"
		RestoreFromBackUpButton.Size = New System.Drawing.Size(95, 40)
		RestoreFromBackUpButton.TabIndex = 4
		RestoreFromBackUpButton.Text = "Restore from" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "back-up"
		RestoreFromBackUpButton.UseVisualStyleBackColor = True
		'
		'NextEntityButton
		'
		NextEntityButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		NextEntityButton.ContextMenuStrip = NavigationContextMenu
		NextEntityButton.Font = New System.Drawing.Font("Arial", 14.25!)
		NextEntityButton.Location = New System.Drawing.Point(542, 6)
		NextEntityButton.Margin = New System.Windows.Forms.Padding(1)
		NextEntityButton.Name = "NextEntityButton"
		NextEntityButton.Size = New System.Drawing.Size(40, 40)
		NextEntityButton.TabIndex = 3
		NextEntityButton.Text = "►"
		NextEntityButton.UseVisualStyleBackColor = True
		'
		'NavigationContextMenu
		'
		NavigationContextMenu.Name = "NavigationContextMenu"
		NavigationContextMenu.Size = New System.Drawing.Size(61, 4)
		'
		'PreviousEntityButton
		'
		PreviousEntityButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		PreviousEntityButton.ContextMenuStrip = NavigationContextMenu
		PreviousEntityButton.Font = New System.Drawing.Font("Arial", 14.25!)
		PreviousEntityButton.Location = New System.Drawing.Point(500, 6)
		PreviousEntityButton.Margin = New System.Windows.Forms.Padding(1)
		PreviousEntityButton.Name = "PreviousEntityButton"
		PreviousEntityButton.Size = New System.Drawing.Size(40, 40)
		PreviousEntityButton.TabIndex = 2
		PreviousEntityButton.Text = "◄"
		PreviousEntityButton.UseVisualStyleBackColor = True
		'
		'CopyToAllScenariosButton
		'
		CopyToAllScenariosButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		CopyToAllScenariosButton.Location = New System.Drawing.Point(3, 6)
		CopyToAllScenariosButton.Name = "CopyToAllScenariosButton"
		CopyToAllScenariosButton.Size = New System.Drawing.Size(95, 40)
		CopyToAllScenariosButton.TabIndex = 0
		CopyToAllScenariosButton.Text = "Copy to active " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "scenarios"
		CopyToAllScenariosButton.UseVisualStyleBackColor = True
		'
		'EditRunEntityForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(595, 283)
		Me.Controls.Add(Me.ButtonsPanel)
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MinimumSize = New System.Drawing.Size(574, 200)
		Me.Name = "EditRunEntityForm"
		Me.Text = "EditRunEntityForm"
		Me.Controls.SetChildIndex(Me.ButtonsPanel, 0)
		ButtonsPanel.ResumeLayout(False)
		ButtonsPanel.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents OK_Button As System.Windows.Forms.Button
	Friend WithEvents DeleteButton As System.Windows.Forms.Button
	Friend WithEvents Cancel_Button As System.Windows.Forms.Button
	Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
	Friend WithEvents CopyToAllScenariosButton As System.Windows.Forms.Button
	Friend WithEvents PreviousEntityButton As System.Windows.Forms.Button
	Friend WithEvents NextEntityButton As System.Windows.Forms.Button
	Friend WithEvents NavigationContextMenu As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents RestoreFromBackUpButton As System.Windows.Forms.Button
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents CancelCombo As System.Windows.Forms.ComboBox
	Friend WithEvents RestoreFromBackupCombo As System.Windows.Forms.ComboBox
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
