''' <summary>
''' Edits the map alignment settings (grid, snapping, ruler, overlap) handed in; the caller applies
''' them after OK, and makes them the default for all maps when SetAsDefault is True.
''' </summary>
Public Class MapDiagramControlsDialog

    Friend SetAsDefault As Boolean

    Public Sub New(ByVal Settings As MapAlignmentSettings)
        InitializeComponent()
        SettingsPropertyGrid.SelectedObject = Settings
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        SetAsDefault = SetAsDefaultCheckBox.Checked
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
