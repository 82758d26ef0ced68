Partial Class EditReservoirForm
    Inherits EditRunEntityForm

    Friend WithEvents viewChartButton As Button
    Friend WithEvents PressureCalculationGroupBox As GroupBox
    Friend WithEvents PressuresFromTableRadioButton As RadioButton
    Friend WithEvents MaterialBalanceRadioButton As RadioButton
    Friend WithEvents DiagramTab As TabPage
    Friend WithEvents DiagramPropertiesEditor As EvvezoPictogramUserEditControl
    Friend WithEvents inputGIIPoption As RadioButton
    Friend WithEvents tableBrowse As Button
    Public WithEvents tableRunNameBox As TextBox
End Class
