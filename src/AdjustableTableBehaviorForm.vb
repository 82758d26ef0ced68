''' <summary>
''' Tool window for the user settings that decide what stays fixed when a value in an adjustable
''' table is changed. Each tick takes effect at once and is saved with the user settings.
''' </summary>
Public Class AdjustableTableBehaviorForm

    Private ReadOnly m_Initialising As Boolean = True

    Public Sub New()
        InitializeComponent()
        KeepBSWForLiquidCheckBox.Checked = MyFutureUserSettings.KeepBSWfixedWhenAdjustingLiquidRate
        KeepBSWForOilCheckBox.Checked = MyFutureUserSettings.KeepBSWfixedWhenAdjustingOilRate
        KeepOilForBSWCheckBox.Checked = MyFutureUserSettings.KeepOilRateFixedWhenAdjustingBSW
        m_Initialising = False
    End Sub

    Private Sub CheckBoxes_CheckedChanged(sender As Object, e As EventArgs) Handles KeepBSWForLiquidCheckBox.CheckedChanged, KeepBSWForOilCheckBox.CheckedChanged, KeepOilForBSWCheckBox.CheckedChanged
        If m_Initialising Then Exit Sub
        Try
            MyFutureUserSettings.KeepBSWfixedWhenAdjustingLiquidRate = KeepBSWForLiquidCheckBox.Checked
            MyFutureUserSettings.KeepBSWfixedWhenAdjustingOilRate = KeepBSWForOilCheckBox.Checked
            MyFutureUserSettings.KeepOilRateFixedWhenAdjustingBSW = KeepOilForBSWCheckBox.Checked
            MyFutureUserSettings.Save()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
