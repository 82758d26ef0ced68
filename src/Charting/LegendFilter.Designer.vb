Namespace Charting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LegendFilter
    Inherits UserControl

    'UserControl overrides dispose to clean up the component list.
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
        FilterLabel = New Label()
        FilterComboBox = New ComboBox()
        SuspendLayout()
        ' 
        ' FilterLabel
        ' 
        FilterLabel.Location = New Point(5, 7)
        FilterLabel.Margin = New Padding(3, 3, 3, 0)
        FilterLabel.Name = "FilterLabel"
        FilterLabel.Size = New Size(44, 24)
        FilterLabel.TabIndex = 0
        FilterLabel.Text = "Filter:"
        ' 
        ' FilterComboBox
        ' 
        FilterComboBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        FilterComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        FilterComboBox.FormattingEnabled = True
        FilterComboBox.Location = New Point(55, 3)
        FilterComboBox.Name = "FilterComboBox"
        FilterComboBox.Size = New Size(312, 24)
        FilterComboBox.TabIndex = 1
        ' 
        ' LegendFilter
        ' 
        AutoScaleDimensions = New SizeF(120F, 120F)
        AutoScaleMode = AutoScaleMode.Dpi
        Controls.Add(FilterComboBox)
        Controls.Add(FilterLabel)
        Name = "LegendFilter"
        Size = New Size(370, 27)
        ResumeLayout(False)
    End Sub

    Friend WithEvents FilterLabel As Label
    Friend WithEvents FilterComboBox As ComboBox
End Class
End Namespace
