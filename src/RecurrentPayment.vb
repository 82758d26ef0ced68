''' <summary>
''' A payment made at a node through a forecast: a fixed amount per day plus terms per unit of
''' the node's flow rates (RecurrentPaymentProperties, per scenario). Stored in RecurrentPayments;
''' a forecast run writes the payments of each step through SqlInsertion_For_Payments.
''' </summary>
Public Class RecurrentPayment
    Inherits EntityInModel

    Private m_ParentNode As Node
    Private m_StepsWritten As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfPayment As String)
        MyBase.New(Parent_Model, NameOfPayment)
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.RecurrentPayments
        End Get
    End Property

    Friend Overrides Function AddNewScenarioEntity(ByVal ParentScenario As Scenario) As EntityInScenario
        Return New RecurrentPaymentProperties(ParentScenario, Me)
    End Function

    Friend Overrides Function DatabaseTableName() As String
        Return "RecurrentPayments"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "PaymentName"
    End Function

    ''' <summary>
    ''' The node whose flows the payment follows; setting it moves the payment between the nodes'
    ''' RecurrentPayments lists.
    ''' </summary>
    Public Property ParentNode As Node
        Get
            Return m_ParentNode
        End Get
        Set(ByVal value As Node)
            If value Is m_ParentNode Then Exit Property
            If m_ParentNode IsNot Nothing Then m_ParentNode.RecurrentPayments.Remove(Me)
            m_ParentNode = value
            If value IsNot Nothing Then value.RecurrentPayments.Add(Me)
            NotifyPropertyChanged("ParentNode")
        End Set
    End Property

    Friend ReadOnly Property ForecastProperties As RecurrentPaymentProperties
        Get
            Return CType(ScenarioEntities(0), RecurrentPaymentProperties)
        End Get
    End Property

    Protected Overrides Sub Delete_EntitySpecific()
        ParentNode = Nothing
    End Sub

    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        With CType(AnotherEntity, RecurrentPayment)
            If .ParentNode Is Nothing AndAlso ParentNode IsNot Nothing Then .ParentNode = .ParentModel.NodeFoundFromName(ParentNode.Name, True, False)
        End With
    End Sub

    ''' <summary>
    ''' For each step completed since the last call (made at each report step and at the end),
    ''' within the payment's dates: the per-day term times the days, plus for each flow-rate term
    ''' its payment per unit times the part of the node's mean rate within the term's band, times
    ''' the days.
    ''' </summary>
    Friend Sub WritePaymentsToDatabase()
        Dim Run As ForecastRun = ParentModel.MeAsForecastRun
        If Run Is Nothing OrElse ParentNode Is Nothing Then Exit Sub
        Dim Props As RecurrentPaymentProperties = ForecastProperties
        Dim Dates() As Date = Run.TimeStepArray
        Dim Results As DatabaseProductionProfile = ParentNode.ResultsProfile
        For i As Integer = m_StepsWritten + 1 To Math.Min(Run.LastCompletedTimeStepIndex, Dates.GetUpperBound(0))
            m_StepsWritten = i
            If Dates(i) <= Props.StartDate OrElse Dates(i - 1) >= Props.EndDate Then Continue For
            Dim Days As Double = (Dates(i) - Dates(i - 1)).TotalDays
            If Days <= 0 Then Continue For
            Dim Amount As Double = Props.PerDayTerm * Days
            For Each Term As FlowRatePaymentTerm In Props.FlowRatePaymentTerms
                Dim Volume As Double
                Select Case Term.RateType
                    Case FlowRatePaymentTerm.FlowRateTypes.OilRate : Volume = Results.Oil.Cumulative(i) - Results.Oil.Cumulative(i - 1)
                    Case FlowRatePaymentTerm.FlowRateTypes.WaterRate : Volume = Results.Water.Cumulative(i) - Results.Water.Cumulative(i - 1)
                    Case FlowRatePaymentTerm.FlowRateTypes.LiquidRate : Volume = Results.Liquid.Cumulative(i) - Results.Liquid.Cumulative(i - 1)
                    Case FlowRatePaymentTerm.FlowRateTypes.TotalGasRate : Volume = Results.TotalGas.Cumulative(i) - Results.TotalGas.Cumulative(i - 1)
                    Case FlowRatePaymentTerm.FlowRateTypes.ProdGasRate : Volume = Results.ProdGas.Cumulative(i) - Results.ProdGas.Cumulative(i - 1)
                    Case FlowRatePaymentTerm.FlowRateTypes.LiftGasRate : Volume = Results.LiftGas.Cumulative(i) - Results.LiftGas.Cumulative(i - 1)
                End Select
                Dim Rate As Double = Volume / Days
                If Not Double.IsNaN(Term.AppliesUpToRate) Then Rate = Math.Min(Rate, Term.AppliesUpToRate)
                If Not Double.IsNaN(Term.AppliesFromRate) Then Rate -= Term.AppliesFromRate
                If Rate > 0 Then Amount += Term.PaymentPerUnit * Rate * Days
            Next
            With Run.SqlInsertion_For_Payments
                .ChangeValue("Run", Run.ID)
                .ChangeValue("PaymentName", Name)
                .ChangeValue("DatePoint", Dates(i))
                .ChangeValue("EntityName", ParentNode.Name)
                .ChangeValue("CashFlow", Props.CashFlowName)
                .ChangeValue("CurrencyUnit", Props.CurrencyUnit)
                .ChangeValue("CashAmount", Amount)
                .SubmitCurrentValuesToGroup()
            End With
        Next
    End Sub

    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Dim Insertion As New SqlInsertion(Database) With {.TableName = "RecurrentPayments"}
        Insertion.AddField("Run", Nothing, FutureDataType.ftString)
        Insertion.AddField("PaymentName", Nothing, FutureDataType.ftString)
        Insertion.AddField("ParentNode", Nothing, FutureDataType.ftString)
        Insertion.AddField("Remarks", Nothing, FutureDataType.ftMemo)
        Return Insertion
    End Function

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue("PaymentName", Name)
            .ChangeValue("ParentNode", If(ParentNode Is Nothing, "", ParentNode.Name))
            .ChangeValue("Remarks", Remarks.ToString)
        End With
    End Sub

    ''' <summary>
    ''' Nodes are read before payments, so the node is found by name.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        Dim NodeName As String = RemoveDBNullsFromString(RS.Fields("ParentNode").Value, "")
        If NodeName <> "" Then ParentNode = ParentModel.NodeFoundFromName(NodeName, True, False)
        Remarks = New System.Text.StringBuilder(RemoveDBNullsFromString(RS.Fields("Remarks").Value, ""))
    End Sub

End Class
