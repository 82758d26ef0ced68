Partial Class EditWellForm
    Inherits FUTURE.EditRunEntityForm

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

    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents wf1_activecheck As System.Windows.Forms.CheckBox
    Public WithEvents wf1_par As System.Windows.Forms.ComboBox
    Public WithEvents wf1_res As System.Windows.Forms.ComboBox
    Public WithEvents wf1_name As System.Windows.Forms.TextBox
    Public WithEvents wf1_uptime As System.Windows.Forms.TextBox
    Public WithEvents wf2_opt_res As System.Windows.Forms.RadioButton
    Public WithEvents wf2_opt_gas As System.Windows.Forms.RadioButton
    Public WithEvents wf2_opt_decline As System.Windows.Forms.RadioButton
    Public WithEvents wf2_opt_table As System.Windows.Forms.RadioButton
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents waterCumAtStartTextBox As System.Windows.Forms.TextBox
    Public WithEvents gasCumAtStartTextBox As System.Windows.Forms.TextBox
    Public WithEvents oilCumAtStartTextBox As System.Windows.Forms.TextBox
    Public WithEvents readCumsFromHistCheck As System.Windows.Forms.CheckBox
    Public WithEvents waterCumAtStartLabel As System.Windows.Forms.Label
    Public WithEvents gasCumAtStartLabel As System.Windows.Forms.Label
    Public WithEvents oilCumAtStartLabel As System.Windows.Forms.Label
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents otherNetworkCheck As System.Windows.Forms.CheckBox
    Public WithEvents BasicSettingsTab As System.Windows.Forms.TabPage
    Public WithEvents wf1_weight As System.Windows.Forms.TextBox
    Public WithEvents TableJoinSpecifiedRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents JoinTableCumText As System.Windows.Forms.TextBox
    Public WithEvents JoinTableCumUnitsLabel As System.Windows.Forms.Label
    Public WithEvents tableJoinFrame As System.Windows.Forms.GroupBox
    Public WithEvents tableEntityNameCombo As System.Windows.Forms.ComboBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents TableTabPage As System.Windows.Forms.TabPage
    Public WithEvents b_rateTextBox As System.Windows.Forms.TextBox
    Public WithEvents a_rateTextBox As System.Windows.Forms.TextBox
    Public WithEvents plateauEnd_RateTextBox As System.Windows.Forms.TextBox
    Public WithEvents cumOilAtRateStartTextBox As System.Windows.Forms.TextBox
    Public WithEvents CutOffOption_Rate As System.Windows.Forms.RadioButton
    Public WithEvents NoCutOffsOption_Rate As System.Windows.Forms.RadioButton
    Public WithEvents Frame8 As System.Windows.Forms.GroupBox
    Public WithEvents optionCcurveRate As System.Windows.Forms.RadioButton
    Public WithEvents optionHarmonicRate As System.Windows.Forms.RadioButton
    Public WithEvents optionHyperbolicRate As System.Windows.Forms.RadioButton
    Public WithEvents optionExponentialRate As System.Windows.Forms.RadioButton
End Class
