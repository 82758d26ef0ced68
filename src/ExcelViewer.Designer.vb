<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExcelViewer
    Inherits FutureBaseModalForm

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SheetsTabControl = New System.Windows.Forms.TabControl()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.SelectionLabel = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SheetsTabControl
        '
        Me.SheetsTabControl.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.SheetsTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetsTabControl.Name = "SheetsTabControl"
        Me.SheetsTabControl.SelectedIndex = 0
        Me.SheetsTabControl.TabIndex = 0
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.SelectionLabel)
        Me.BottomPanel.Controls.Add(Me.OKButton)
        Me.BottomPanel.Controls.Add(Me.CancelButton_Renamed)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(800, 44)
        Me.BottomPanel.TabIndex = 1
        '
        'SelectionLabel
        '
        Me.SelectionLabel.AutoSize = True
        Me.SelectionLabel.Location = New System.Drawing.Point(10, 14)
        Me.SelectionLabel.Name = "SelectionLabel"
        Me.SelectionLabel.Text = "Selected range:"
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(584, 6)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(98, 31)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(692, 6)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(98, 31)
        Me.CancelButton_Renamed.TabIndex = 1
        Me.CancelButton_Renamed.Text = "Close"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = True
        '
        'ExcelViewer
        '
        Me.CancelButton = Me.CancelButton_Renamed
        Me.ClientSize = New System.Drawing.Size(800, 520)
        Me.Controls.Add(Me.SheetsTabControl)
        Me.Controls.Add(Me.BottomPanel)
        Me.Name = "ExcelViewer"
        Me.Text = "Excel"
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SheetsTabControl As System.Windows.Forms.TabControl
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectionLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton_Renamed As System.Windows.Forms.Button
End Class
