<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CategoryMembershipFromExcel
    Inherits CreateEntitiesFromExcel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CategorisationComboBox = New System.Windows.Forms.ComboBox()
        Me.CategorisationLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CategorisationComboBox
        '
        Me.CategorisationComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CategorisationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CategorisationComboBox.Name = "CategorisationComboBox"
        Me.CategorisationComboBox.Size = New System.Drawing.Size(192, 23)
        Me.CategorisationComboBox.TabIndex = 33
        '
        'CategorisationLabel
        '
        Me.CategorisationLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CategorisationLabel.AutoSize = True
        Me.CategorisationLabel.Name = "CategorisationLabel"
        Me.CategorisationLabel.TabIndex = 34
        Me.CategorisationLabel.Text = "Categorisation"
        '
        'CategoryMembershipFromExcel
        '
        Me.ClientSize = New System.Drawing.Size(645, 260)
        Me.Name = "CategoryMembershipFromExcel"
        Me.Text = "Category Membership from Excel list"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CategorisationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CategorisationLabel As System.Windows.Forms.Label
End Class
