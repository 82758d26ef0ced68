Partial Class EditWellForm
    Inherits FUTURE.EditRunEntityForm

    Friend WithEvents GasRateStartOptionBox As GroupBox
    Friend WithEvents GasRateStartHonorLastWellTest As RadioButton
    Friend WithEvents GasRateStartHonorLastHistorical As RadioButton
    Friend WithEvents GasRateStartUserSpecified As RadioButton
    Public WithEvents GasRateAtDeclineStartTextBox As TextBox
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents RateChartContainer As Label
    Friend WithEvents PZChartContainer As Label
    Friend WithEvents FGLRChartContainer As Label
    Friend WithEvents RateCumChartContainer As Label
    Friend WithEvents WcCumChartContainer As Label
    Friend WithEvents UndockChartButton As Button
    Friend WithEvents EditChartButton As Button
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents EnlargeButton1 As Button
    Friend WithEvents EnlargeButton2 As Button
    Friend WithEvents SplitContainer4 As SplitContainer
    Friend WithEvents EnlargeButton3 As Button
    Friend WithEvents EnlargeButton4 As Button
    Friend WithEvents UndockButton1 As Button
    Friend WithEvents UndockButton2 As Button
    Friend WithEvents UndockButton3 As Button
    Friend WithEvents UndockButton4 As Button
    Public WithEvents TableTypeGroupBox As GroupBox
    Public WithEvents AdjustableTableRadioButton As RadioButton
    Public WithEvents SpectreTableRadioButton As RadioButton
    Public WithEvents Label10 As Label
    Friend WithEvents AdjustableTablePointsBox As TextBox
    Friend WithEvents dgvAdjTable As EvvezoDataGridView
    Public WithEvents honourTableShutInPeriodsCheckBox As CheckBox
    Friend WithEvents ConstraintsTab As TabPage
    Public WithEvents Frame2 As GroupBox
    Public WithEvents _wf1_maxrates_6 As TextBox
    Public WithEvents maxProdGasLabel As Label
    Public WithEvents wf1_units6 As Label
    Public WithEvents GasLiftTargetTGLRbox As TextBox
    Public WithEvents _wf1_maxrates_1 As TextBox
    Public WithEvents _wf1_maxrates_5 As TextBox
    Public WithEvents _wf1_maxrates_2 As TextBox
    Public WithEvents _wf1_maxrates_3 As TextBox
    Public WithEvents _wf1_maxrates_4 As TextBox
    Public WithEvents GasLiftTargetTGLRUnitsLabel As Label
End Class
