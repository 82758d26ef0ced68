<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EvvezoPictogramUserEditControl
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
        Me.PropertiesTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.ShapeLabel = New System.Windows.Forms.Label()
        Me.ShapeTextBox = New System.Windows.Forms.TextBox()
        Me.FillColorLabel = New System.Windows.Forms.Label()
        Me.FillColorTextBox = New System.Windows.Forms.TextBox()
        Me.SizeLabel = New System.Windows.Forms.Label()
        Me.SizeTextBox = New System.Windows.Forms.TextBox()
        Me.TextColorLabel = New System.Windows.Forms.Label()
        Me.TextColorTextBox = New System.Windows.Forms.TextBox()
        Me.TextFontLabel = New System.Windows.Forms.Label()
        Me.TextFontTextBox = New System.Windows.Forms.TextBox()
        Me.TextPositionLabel = New System.Windows.Forms.Label()
        Me.TextPositionTextBox = New System.Windows.Forms.TextBox()
        Me.ParentLineColourLabel = New System.Windows.Forms.Label()
        Me.ParentLineColourTextBox = New System.Windows.Forms.TextBox()
        Me.ParentLineWidthLabel = New System.Windows.Forms.Label()
        Me.ParentLineWidthTextBox = New System.Windows.Forms.TextBox()
        Me.StepParentLineColourLabel = New System.Windows.Forms.Label()
        Me.StepParentLineColourTextBox = New System.Windows.Forms.TextBox()
        Me.StepParentLineWidthLabel = New System.Windows.Forms.Label()
        Me.StepParentLineWidthTextBox = New System.Windows.Forms.TextBox()
        Me.PropertiesTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PropertiesTableLayoutPanel
        '
        Me.PropertiesTableLayoutPanel.AutoSize = True
        Me.PropertiesTableLayoutPanel.ColumnCount = 2
        Me.PropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.PropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PropertiesTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PropertiesTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.PropertiesTableLayoutPanel.Name = "PropertiesTableLayoutPanel"
        Me.PropertiesTableLayoutPanel.RowCount = 10
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.ShapeLabel, 0, 0)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.ShapeTextBox, 1, 0)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.FillColorLabel, 0, 1)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.FillColorTextBox, 1, 1)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.SizeLabel, 0, 2)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.SizeTextBox, 1, 2)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.TextColorLabel, 0, 3)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.TextColorTextBox, 1, 3)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.TextFontLabel, 0, 4)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.TextFontTextBox, 1, 4)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.TextPositionLabel, 0, 5)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.TextPositionTextBox, 1, 5)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.ParentLineColourLabel, 0, 6)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.ParentLineColourTextBox, 1, 6)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.ParentLineWidthLabel, 0, 7)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.ParentLineWidthTextBox, 1, 7)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.StepParentLineColourLabel, 0, 8)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.StepParentLineColourTextBox, 1, 8)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.StepParentLineWidthLabel, 0, 9)
        Me.PropertiesTableLayoutPanel.Controls.Add(Me.StepParentLineWidthTextBox, 1, 9)
        Me.PropertiesTableLayoutPanel.Size = New System.Drawing.Size(350, 290)
        Me.PropertiesTableLayoutPanel.TabIndex = 0
        '
        'ShapeLabel
        '
        Me.ShapeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ShapeLabel.AutoSize = True
        Me.ShapeLabel.Name = "ShapeLabel"
        Me.ShapeLabel.Text = "Shape:"
        '
        'ShapeTextBox
        '
        Me.ShapeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShapeTextBox.Name = "ShapeTextBox"
        Me.ShapeTextBox.TabIndex = 0
        '
        'FillColorLabel
        '
        Me.FillColorLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FillColorLabel.AutoSize = True
        Me.FillColorLabel.Name = "FillColorLabel"
        Me.FillColorLabel.Text = "Fill colour:"
        '
        'FillColorTextBox
        '
        Me.FillColorTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FillColorTextBox.Name = "FillColorTextBox"
        Me.FillColorTextBox.TabIndex = 1
        '
        'SizeLabel
        '
        Me.SizeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SizeLabel.AutoSize = True
        Me.SizeLabel.Name = "SizeLabel"
        Me.SizeLabel.Text = "Size:"
        '
        'SizeTextBox
        '
        Me.SizeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SizeTextBox.Name = "SizeTextBox"
        Me.SizeTextBox.TabIndex = 2
        '
        'TextColorLabel
        '
        Me.TextColorLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TextColorLabel.AutoSize = True
        Me.TextColorLabel.Name = "TextColorLabel"
        Me.TextColorLabel.Text = "Text colour:"
        '
        'TextColorTextBox
        '
        Me.TextColorTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextColorTextBox.Name = "TextColorTextBox"
        Me.TextColorTextBox.TabIndex = 3
        '
        'TextFontLabel
        '
        Me.TextFontLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TextFontLabel.AutoSize = True
        Me.TextFontLabel.Name = "TextFontLabel"
        Me.TextFontLabel.Text = "Text font:"
        '
        'TextFontTextBox
        '
        Me.TextFontTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextFontTextBox.Name = "TextFontTextBox"
        Me.TextFontTextBox.TabIndex = 4
        '
        'TextPositionLabel
        '
        Me.TextPositionLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TextPositionLabel.AutoSize = True
        Me.TextPositionLabel.Name = "TextPositionLabel"
        Me.TextPositionLabel.Text = "Text position:"
        '
        'TextPositionTextBox
        '
        Me.TextPositionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextPositionTextBox.Name = "TextPositionTextBox"
        Me.TextPositionTextBox.TabIndex = 5
        '
        'ParentLineColourLabel
        '
        Me.ParentLineColourLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ParentLineColourLabel.AutoSize = True
        Me.ParentLineColourLabel.Name = "ParentLineColourLabel"
        Me.ParentLineColourLabel.Text = "Parent line colour:"
        '
        'ParentLineColourTextBox
        '
        Me.ParentLineColourTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParentLineColourTextBox.Name = "ParentLineColourTextBox"
        Me.ParentLineColourTextBox.TabIndex = 6
        '
        'ParentLineWidthLabel
        '
        Me.ParentLineWidthLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ParentLineWidthLabel.AutoSize = True
        Me.ParentLineWidthLabel.Name = "ParentLineWidthLabel"
        Me.ParentLineWidthLabel.Text = "Parent line width:"
        '
        'ParentLineWidthTextBox
        '
        Me.ParentLineWidthTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParentLineWidthTextBox.Name = "ParentLineWidthTextBox"
        Me.ParentLineWidthTextBox.TabIndex = 7
        '
        'StepParentLineColourLabel
        '
        Me.StepParentLineColourLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.StepParentLineColourLabel.AutoSize = True
        Me.StepParentLineColourLabel.Name = "StepParentLineColourLabel"
        Me.StepParentLineColourLabel.Text = "Step-parent line colour:"
        '
        'StepParentLineColourTextBox
        '
        Me.StepParentLineColourTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StepParentLineColourTextBox.Name = "StepParentLineColourTextBox"
        Me.StepParentLineColourTextBox.TabIndex = 8
        '
        'StepParentLineWidthLabel
        '
        Me.StepParentLineWidthLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.StepParentLineWidthLabel.AutoSize = True
        Me.StepParentLineWidthLabel.Name = "StepParentLineWidthLabel"
        Me.StepParentLineWidthLabel.Text = "Step-parent line width:"
        '
        'StepParentLineWidthTextBox
        '
        Me.StepParentLineWidthTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StepParentLineWidthTextBox.Name = "StepParentLineWidthTextBox"
        Me.StepParentLineWidthTextBox.TabIndex = 9
        '
        'EvvezoPictogramUserEditControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PropertiesTableLayoutPanel)
        Me.Name = "EvvezoPictogramUserEditControl"
        Me.Size = New System.Drawing.Size(350, 300)
        Me.PropertiesTableLayoutPanel.ResumeLayout(False)
        Me.PropertiesTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PropertiesTableLayoutPanel As TableLayoutPanel
    Friend WithEvents ShapeLabel As Label
    Friend WithEvents ShapeTextBox As TextBox
    Friend WithEvents FillColorLabel As Label
    Friend WithEvents FillColorTextBox As TextBox
    Friend WithEvents SizeLabel As Label
    Friend WithEvents SizeTextBox As TextBox
    Friend WithEvents TextColorLabel As Label
    Friend WithEvents TextColorTextBox As TextBox
    Friend WithEvents TextFontLabel As Label
    Friend WithEvents TextFontTextBox As TextBox
    Friend WithEvents TextPositionLabel As Label
    Friend WithEvents TextPositionTextBox As TextBox
    Friend WithEvents ParentLineColourLabel As Label
    Friend WithEvents ParentLineColourTextBox As TextBox
    Friend WithEvents ParentLineWidthLabel As Label
    Friend WithEvents ParentLineWidthTextBox As TextBox
    Friend WithEvents StepParentLineColourLabel As Label
    Friend WithEvents StepParentLineColourTextBox As TextBox
    Friend WithEvents StepParentLineWidthLabel As Label
    Friend WithEvents StepParentLineWidthTextBox As TextBox
End Class
