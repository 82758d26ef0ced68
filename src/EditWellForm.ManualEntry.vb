' Declares, for the well-editing form, the text boxes and labels for well count, value, reserves
' and rate multipliers and UDF weights, and two properties that tell whether the edited segment's
' network is production or injection.
Option Strict On
Option Explicit On

Partial Class EditWellForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' WithEvents lets other parts of the class attach handlers to these controls with Handles
    ''' clauses.
    ''' </summary>
    Public WithEvents wellCountTextBox As System.Windows.Forms.TextBox
    Public WithEvents wellCountLabel As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents ValueMultiplierTextBox As System.Windows.Forms.TextBox
    Public WithEvents ValueMultiplierLabel As System.Windows.Forms.Label
    Public WithEvents reservesMultiplierTextBox As System.Windows.Forms.TextBox
    Public WithEvents ratesMultiplierTextbox As System.Windows.Forms.TextBox
    Public WithEvents ReservesMultiplierLabel As System.Windows.Forms.Label
    Public WithEvents RatesMultiplierLabel As System.Windows.Forms.Label
    Public WithEvents UdfWaterWeightTextBox As System.Windows.Forms.TextBox
    Public WithEvents UdfOilWeightTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents UdfLiftGasWeightTextBox As System.Windows.Forms.TextBox
    Public WithEvents UdfPGasWeightTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label

#Region "Form Fields"
    Private ReadOnly Property IsEditingProduction As Boolean
        Get
            ' Reads GUIWellSegment.ParentNetwork on every call, so both must be set before either
            ' property is read.
            Return GUIWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction
        End Get
    End Property

    Private ReadOnly Property IsEditingInjection As Boolean
        Get
            ' Negates the production check, so any network type other than ftProduction counts as
            ' injection.
            Return Not IsEditingProduction
        End Get
    End Property
#End Region

End Class
