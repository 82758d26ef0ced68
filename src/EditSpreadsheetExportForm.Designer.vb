<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditSpreadsheetExportForm
    Inherits FUTURE.EditNonEntityInModelForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditSpreadsheetExportForm))
        btnOK = New System.Windows.Forms.Button()
        btnCancel = New System.Windows.Forms.Button()
        AddSSEButton = New System.Windows.Forms.Button()
        DeleteSSEButton = New System.Windows.Forms.Button()
        MoveSSEUpButton = New System.Windows.Forms.Button()
        MoveSSEDownButton = New System.Windows.Forms.Button()
        Label6 = New System.Windows.Forms.Label()
        SdgvSpreadsheetExports = New EvvezoDataGridView()
        DirectCast(SdgvSpreadsheetExports, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnOK
        ' 
        btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        btnOK.AutoSize = True
        btnOK.Location = New System.Drawing.Point(426, 518)
        btnOK.Name = "btnOK"
        btnOK.Size = New System.Drawing.Size(81, 25)
        btnOK.TabIndex = 8
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        btnCancel.AutoSize = True
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnCancel.Location = New System.Drawing.Point(513, 518)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New System.Drawing.Size(81, 25)
        btnCancel.TabIndex = 9
        btnCancel.Text = "Cancel"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' AddSSEButton
        ' 
        AddSSEButton.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        AddSSEButton.AutoSize = True
        AddSSEButton.Location = New System.Drawing.Point(900, 83)
        AddSSEButton.Name = "AddSSEButton"
        AddSSEButton.Size = New System.Drawing.Size(95, 25)
        AddSSEButton.TabIndex = 0
        AddSSEButton.Text = "Add"
        AddSSEButton.UseVisualStyleBackColor = True
        ' 
        ' DeleteSSEButton
        ' 
        DeleteSSEButton.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        DeleteSSEButton.AutoSize = True
        DeleteSSEButton.Location = New System.Drawing.Point(900, 112)
        DeleteSSEButton.Name = "DeleteSSEButton"
        DeleteSSEButton.Size = New System.Drawing.Size(95, 25)
        DeleteSSEButton.TabIndex = 1
        DeleteSSEButton.Text = "Delete"
        DeleteSSEButton.UseVisualStyleBackColor = True
        ' 
        ' MoveSSEUpButton
        ' 
        MoveSSEUpButton.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        MoveSSEUpButton.AutoSize = True
        MoveSSEUpButton.Location = New System.Drawing.Point(900, 141)
        MoveSSEUpButton.Name = "MoveSSEUpButton"
        MoveSSEUpButton.Size = New System.Drawing.Size(95, 25)
        MoveSSEUpButton.TabIndex = 2
        MoveSSEUpButton.Text = "Move Up"
        MoveSSEUpButton.UseVisualStyleBackColor = True
        ' 
        ' MoveSSEDownButton
        ' 
        MoveSSEDownButton.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        MoveSSEDownButton.AutoSize = True
        MoveSSEDownButton.Location = New System.Drawing.Point(900, 170)
        MoveSSEDownButton.Name = "MoveSSEDownButton"
        MoveSSEDownButton.Size = New System.Drawing.Size(95, 25)
        MoveSSEDownButton.TabIndex = 3
        MoveSSEDownButton.Text = "Move Down"
        MoveSSEDownButton.UseVisualStyleBackColor = True
        ' 
        ' Label6
        ' 
        Label6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Label6.Font = New System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Italic)
        Label6.Location = New System.Drawing.Point(12, 9)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(857, 60)
        Label6.TabIndex = 25
        Label6.Text = resources.GetString("Label6.Text")
        ' 
        ' SdgvSpreadsheetExports
        ' 
        SdgvSpreadsheetExports.AllowUserToAddRows = False
        SdgvSpreadsheetExports.AllowUserToDeleteRows = False
        SdgvSpreadsheetExports.AllowUserToResizeColumns = False
        SdgvSpreadsheetExports.AllowUserToResizeRows = False
        SdgvSpreadsheetExports.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        SdgvSpreadsheetExports.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        SdgvSpreadsheetExports.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        SdgvSpreadsheetExports.IsBuiltInContextMenuEnabled = False
        SdgvSpreadsheetExports.Location = New System.Drawing.Point(15, 72)
        SdgvSpreadsheetExports.Name = "SdgvSpreadsheetExports"
        SdgvSpreadsheetExports.RowHeadersVisible = False
        SdgvSpreadsheetExports.Size = New System.Drawing.Size(854, 440)
        SdgvSpreadsheetExports.TabIndex = 4
        ' 
        ' EditSpreadsheetExportForm
        ' 
        AcceptButton = btnOK
        AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
        CancelButton = btnCancel
        ClientSize = New System.Drawing.Size(1019, 551)
        Controls.Add(SdgvSpreadsheetExports)
        Controls.Add(AddSSEButton)
        Controls.Add(MoveSSEDownButton)
        Controls.Add(DeleteSSEButton)
        Controls.Add(MoveSSEUpButton)
        Controls.Add(Label6)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Location = New System.Drawing.Point(3, 29)
        MinimumSize = New System.Drawing.Size(450, 479)
        Name = "EditSpreadsheetExportForm"
        Text = "Add/Edit Spreadsheet Exports"
        DirectCast(SdgvSpreadsheetExports, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents SdgvSpreadsheetExports As EvvezoDataGridView
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents AddSSEButton As Button
    Friend WithEvents DeleteSSEButton As Button
    Friend WithEvents MoveSSEUpButton As Button
    Friend WithEvents MoveSSEDownButton As Button
    Friend WithEvents Label6 As Label
End Class
