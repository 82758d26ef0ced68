Partial Class EditWellForm
    Inherits EditRunEntityForm

    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents CalculateLinearInflowParametersButton As Button
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel
    Friend WithEvents ResDatumShiftGroupBox As GroupBox
    Friend WithEvents VFPInputGroupBox As GroupBox
    Friend WithEvents PipelineNameLabel As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents PowerTabPage As TabPage
    Public WithEvents powerUsedGroupBox As GroupBox
    Public WithEvents powerForLiftGasTextBox As TextBox
    Public WithEvents Label5 As Label
    Public WithEvents powerForLiftGasUnitsLabel As Label
    Public WithEvents powerForInjGasTextBox As TextBox
    Public WithEvents powerBaseLoadTextBox As TextBox
    Public WithEvents powerForInjWaterTextBox As TextBox
    Public WithEvents powerForOilTextBox As TextBox
    Public WithEvents PowerForWaterTextBox As TextBox
    Public WithEvents powerForTotalGasTextBox As TextBox
    Public WithEvents powerForInjGasUnitsLabel As Label
    Public WithEvents Label20 As Label
    Public WithEvents Label22 As Label
    Public WithEvents Label25 As Label
    Public WithEvents Label29 As Label
    Public WithEvents Label30 As Label
    Public WithEvents Label32 As Label
    Public WithEvents powerForInjWaterUnitsLabel As Label
    Public WithEvents powerForTotalGasUnitsLabel As Label
    Public WithEvents powerForWaterUnitsLabel As Label
    Public WithEvents powerForOilUnitsLabel As Label
    Public WithEvents powerBaseLoadUnitsLabel As Label
    Friend WithEvents MainChartBottomPanel As Panel
    Friend WithEvents SwapCurvesWithScenarioCheckBox As CheckBox
End Class
