<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditMapLabelOrContainerForm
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
        Me.LabelTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FontButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextColorButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FillColorButton = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TransparencyNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.HorizontalComboBox = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.VerticalComboBox = New System.Windows.Forms.ComboBox()
        Me.RoundedCornersCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 15)
        Me.Label1.Text = "Label Text"
        Me.LabelTextBox.Location = New System.Drawing.Point(160, 13)
        Me.LabelTextBox.Name = "LabelTextBox"
        Me.LabelTextBox.Size = New System.Drawing.Size(250, 23)
        Me.LabelTextBox.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 15)
        Me.Label2.Text = "Font"
        Me.FontButton.Location = New System.Drawing.Point(160, 42)
        Me.FontButton.Name = "FontButton"
        Me.FontButton.Size = New System.Drawing.Size(250, 23)
        Me.FontButton.TabIndex = 1
        Me.Label3.Location = New System.Drawing.Point(12, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 15)
        Me.Label3.Text = "Text Colour"
        Me.TextColorButton.Location = New System.Drawing.Point(160, 71)
        Me.TextColorButton.Name = "TextColorButton"
        Me.TextColorButton.Size = New System.Drawing.Size(60, 23)
        Me.TextColorButton.TabIndex = 2
        Me.Label4.Location = New System.Drawing.Point(12, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 15)
        Me.Label4.Text = "Fill Colour"
        Me.FillColorButton.Location = New System.Drawing.Point(160, 100)
        Me.FillColorButton.Name = "FillColorButton"
        Me.FillColorButton.Size = New System.Drawing.Size(60, 23)
        Me.FillColorButton.TabIndex = 3
        Me.Label5.Location = New System.Drawing.Point(12, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(145, 15)
        Me.Label5.Text = "Fill Transparency (%)"
        Me.TransparencyNumericUpDown.Location = New System.Drawing.Point(160, 129)
        Me.TransparencyNumericUpDown.Name = "TransparencyNumericUpDown"
        Me.TransparencyNumericUpDown.Size = New System.Drawing.Size(60, 23)
        Me.TransparencyNumericUpDown.TabIndex = 4
        Me.Label6.Location = New System.Drawing.Point(12, 161)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(145, 15)
        Me.Label6.Text = "Horizontal Alignment"
        Me.HorizontalComboBox.Location = New System.Drawing.Point(160, 158)
        Me.HorizontalComboBox.Name = "HorizontalComboBox"
        Me.HorizontalComboBox.Size = New System.Drawing.Size(150, 23)
        Me.HorizontalComboBox.TabIndex = 5
        Me.HorizontalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HorizontalComboBox.Items.AddRange(New Object() {"Left", "Centre", "Right"})
        Me.Label7.Location = New System.Drawing.Point(12, 190)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(145, 15)
        Me.Label7.Text = "Vertical Alignment"
        Me.VerticalComboBox.Location = New System.Drawing.Point(160, 187)
        Me.VerticalComboBox.Name = "VerticalComboBox"
        Me.VerticalComboBox.Size = New System.Drawing.Size(150, 23)
        Me.VerticalComboBox.TabIndex = 6
        Me.VerticalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VerticalComboBox.Items.AddRange(New Object() {"Top", "Middle", "Bottom"})
        Me.RoundedCornersCheckBox.Location = New System.Drawing.Point(160, 216)
        Me.RoundedCornersCheckBox.Name = "RoundedCornersCheckBox"
        Me.RoundedCornersCheckBox.Size = New System.Drawing.Size(250, 23)
        Me.RoundedCornersCheckBox.TabIndex = 7
        Me.RoundedCornersCheckBox.Text = "Rounded corners"
        Me.ClientSize = New System.Drawing.Size(595, 300)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FontButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextColorButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.FillColorButton)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TransparencyNumericUpDown)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.HorizontalComboBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.VerticalComboBox)
        Me.Controls.Add(Me.RoundedCornersCheckBox)
        Me.Name = "EditMapLabelOrContainerForm"
        Me.Text = "EditMapLabelOrContainerForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents LabelTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents FontButton As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents TextColorButton As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents FillColorButton As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents TransparencyNumericUpDown As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents HorizontalComboBox As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents VerticalComboBox As ComboBox
    Friend WithEvents RoundedCornersCheckBox As CheckBox
End Class
