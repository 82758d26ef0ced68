' Declares, for the reservoir editing form built on EditRunEntityForm, the controls it holds as
' WithEvents fields so that Handles clauses can bind to their events: three option buttons in a
' production-model group, table and decline model groups, two date pickers, two buttons and a flow
' layout panel, plus an initialising flag and a public list of text boxes.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class EditReservoirForm
    Inherits FUTURE.EditRunEntityForm

    'Required by the Windows Form Designer

    Friend WithEvents CalculateSGButton As System.Windows.Forms.Button
    Friend WithEvents ProductionModelGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NoneOptionButton As System.Windows.Forms.RadioButton
    Friend WithEvents DeclineOptionButton As System.Windows.Forms.RadioButton
    Friend WithEvents TableOptionButton As System.Windows.Forms.RadioButton
    Friend WithEvents TableModelGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SetJoinHistToPredStartButton As System.Windows.Forms.Button
    Friend WithEvents JoinHistoryDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents JoinTableDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents DeclineModelGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel

    Private m_initialising As Boolean

    ''' <summary>
    ''' Declared without an initializer, so it stays Nothing until some code assigns a list.
    ''' </summary>
    Public GasC_Text As List(Of TextBox)

End Class
