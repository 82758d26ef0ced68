<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class EditWellForm
    Inherits EditRunEntityForm

    'Required by the Windows Form Designer

    Friend WithEvents Label37 As System.Windows.Forms.Label
    ''' <summary>
    ''' Each control field is declared WithEvents, so any method of this class whose Handles clause
    ''' names it is wired to whatever control the field holds, and assigning a new control to the
    ''' field moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents ReservesEtcRateLabel As System.Windows.Forms.Label
    Friend WithEvents OilUrOrDeclineRateLabel As System.Windows.Forms.Label
    Friend WithEvents rateDeclineFrame As System.Windows.Forms.GroupBox
    Friend WithEvents urOrDeclineCutTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Windows Forms makes radio buttons exclusive by parent container, not by name, so these two
    ''' cut-off options turn each other off only while they sit in the same container.
    ''' </summary>
    Friend WithEvents NoCutOffsOption_Cut As System.Windows.Forms.RadioButton
    Friend WithEvents CutOffOption_Cut As System.Windows.Forms.RadioButton
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A TextBox holds text only, so the cumulative oil, plateau end, a and b values typed here
    ''' reach any calculation only after being parsed to numbers.
    ''' </summary>
    Friend WithEvents cumOilAtCutStartTextBox As System.Windows.Forms.TextBox
    Friend WithEvents plateauEnd_CutTextBox As System.Windows.Forms.TextBox
    Friend WithEvents a_cutTextBox As System.Windows.Forms.TextBox
    Friend WithEvents b_cutTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OilUrOrDeclineCutLabel As System.Windows.Forms.Label
    Friend WithEvents reservesEtcCutLabel As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    ''' <summary>
    ''' These two liquid-calculation choices, like the cut-off pair above, exclude each other only
    ''' when they share one parent container.
    ''' </summary>
    Friend WithEvents twoDeclineCurvesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents cutDeclineWithLiquidTrendRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LiquidCalculationTypeFrame As System.Windows.Forms.GroupBox
    Friend WithEvents _SSTab1_OilDeclineTabPage As System.Windows.Forms.TabPage
    Friend WithEvents gorAtEndTextBox As System.Windows.Forms.TextBox
    Friend WithEvents gorTrendFrame As System.Windows.Forms.GroupBox
    Friend WithEvents wf1_gasbreakthrough As System.Windows.Forms.TextBox
    Friend WithEvents equilFGLRbox As System.Windows.Forms.TextBox
    Friend WithEvents wf1_freeglr As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents FGLRparametersFrame As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' These declarations use the short type names Button, Label and so on; they resolve to the
    ''' same System.Windows.Forms types as the fully qualified ones above through the project's
    ''' imports.
    ''' </summary>
    Friend WithEvents ShowCurbsButton As Button
    Friend WithEvents ShowPlannedChangesButton As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents CurbCountLabel As Label
    Friend WithEvents PlannedChangeCountLabel As Label
    ''' <summary>
    ''' A TabPage is shown only while it belongs to a TabControl's TabPages collection; declaring
    ''' the field alone displays nothing.
    ''' </summary>
    Friend WithEvents MultipliersTabPage As TabPage
    Friend WithEvents UdfWeightsGroupBox As GroupBox
    Friend WithEvents OilDensityGroupBox As GroupBox
    Friend WithEvents dDensity_dCumUnitsLabel As Label
    Friend WithEvents OriginalOilDensityUnitsLabel As Label
    Friend WithEvents dDensity_dCumTextBox As TextBox
    Friend WithEvents dDensity_dCumLabel As Label
    Friend WithEvents OriginalOilDensityTextBox As TextBox
    Friend WithEvents OriginalOilDensityLabel As Label
    Friend WithEvents ProjectGroupLabel As System.Windows.Forms.Label
    Friend WithEvents WorkSequenceLabel As System.Windows.Forms.Label
    Friend WithEvents SpectreTablePanel As System.Windows.Forms.Panel
    Friend WithEvents AdjustableTablePanel As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ProjectFromActivityGroupLabel As Label
    ''' <summary>
    ''' Setting a DateTimePicker's Value outside its MinDate to MaxDate range throws
    ''' ArgumentOutOfRangeException, so any date copied in must lie within that range.
    ''' </summary>
    Friend WithEvents JoinHistoryDateTimePicker As DateTimePicker
    Friend WithEvents SetJoinHistToPredStartButton As Button
    ''' <summary>
    ''' These two lookup choices exclude each other only when they share one parent container.
    ''' </summary>
    Friend WithEvents TableLookupByInjectionWater As RadioButton
    Friend WithEvents TableLookupByInjectionGas As RadioButton

    ''' <summary>
    ''' Starts as Nothing, as every reference field does, so any code that reads it before it is
    ''' assigned must allow for that.
    ''' </summary>
    Private m_ScenarioOfWellPropertiesForOtherDeclines As Scenario
    ''' <summary>
    ''' Starts False, as every Boolean field does, so a fresh window does not count as initialising
    ''' until this is set.
    ''' </summary>
    Private m_Initialising As Boolean

    ''' <summary>
    ''' Instance field rather than Shared, so it starts False in every new window. One window's
    ''' value never carries into another.
    ''' </summary>
    Private needToSetDeclineModelWarningGiven As Boolean
    ''' <summary>
    ''' Holds 0 until first assigned, as every Double field does.
    ''' </summary>
    Private declineCumOilStartPoint As Double

    ''' <summary>
    ''' Starts as Nothing and must be created before any chart form can be added to it.
    ''' </summary>
    Private chartsCollection As List(Of InteractiveChartForm)
    ''' <summary>
    ''' Starts as Nothing and is separate from chartsCollection; declaring it does not place it in
    ''' that list.
    ''' </summary>
    Private m_mainChart As InteractiveChartForm
End Class
