' Exposes one work sequence to the user interface. Currency and cash flow name read and write the
' model-wide WorkSequence, so they apply to every scenario. Start date, last finish and cost
' figures come from this scenario's WorkSequenceProperties, with costs shown and entered in
' millions.
Option Explicit On

Public Class WorkSequencePresentationModel
    Inherits ScenarioEntityPresentationModel

    Public Overrides Sub Initialize(baseEntityInScenario As EntityInScenario)
        MyBase.Initialize(baseEntityInScenario)
    End Sub

    Private ReadOnly Property MyWorkSequence As WorkSequence
        Get
            Return Me.ModelEntity
        End Get
    End Property

    Private ReadOnly Property MyWorkSequenceProperties As WorkSequenceProperties
        Get
            Return Me.ScenarioEntity
        End Get
    End Property

    Public Property Currency As String
        Get
            Return Me.MyWorkSequence.CurrencyUnit
        End Get
        Set(value As String)
            Me.MyWorkSequence.CurrencyUnit = value
        End Set
    End Property

    Public Property CashFlowName As String
        Get
            Return Me.MyWorkSequence.CashFlowName
        End Get
        Set(value As String)
            Me.MyWorkSequence.CashFlowName = value
        End Set
    End Property

    ''' <summary>
    ''' The start date is per scenario, unlike Currency and CashFlowName above.
    ''' </summary>
    Public Property StartDate As DateTime
        Get
            Return Me.MyWorkSequenceProperties.StartDate
        End Get
        Set(value As DateTime)
            Me.MyWorkSequenceProperties.StartDate = value
        End Set
    End Property

    Public ReadOnly Property LastCompletionDate As DateTime
        Get
            Return Me.MyWorkSequenceProperties.GetLatestFinishDate()
        End Get
    End Property

    Public ReadOnly Property TotalCostMMString() As String
        Get
            ' Multiplying by 0.000001 gives millions, so a total of 12,500,000 shows as about
            ' 12.5; the factor is not exact in binary, so trailing digits can appear, and
            ' formatting follows the current culture.
            Return (Me.MyWorkSequenceProperties.GetTotalCost() * 0.000001).ToString
        End Get
    End Property

    Public Property CostPerDayMMString() As String
        Get
            Return (Me.MyWorkSequenceProperties.CostsPerDay * 0.000001).ToString
        End Get
        Set(value As String)
            ' Input is in millions and parsed with the current culture: "0.25" stores a daily cost
            ' of 250000, and text that fails to parse leaves the rate unchanged.
            Dim CPD As Double
            If Double.TryParse(value, CPD) Then
                Me.MyWorkSequenceProperties.CostsPerDay = CPD * 1000000
            End If
        End Set
    End Property

End Class
