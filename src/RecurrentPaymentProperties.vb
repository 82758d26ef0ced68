''' <summary>
''' Per-scenario settings of a RecurrentPayment: cash flow and currency, the dates it applies
''' between, the fixed amount per day and the flow-rate terms. Stored in RecurrentPayments under
''' the scenario's run, with the terms in FlowRatePaymentTerms.
''' </summary>
Public Class RecurrentPaymentProperties
    Inherits EntityInScenario

    Public CurrencyUnit As String = "USD"
    Public CashFlowName As String = "OPEX"
    ''' <summary>
    ''' StartDate and EndDate default to a very wide span, so a payment with unset dates covers any
    ''' date in practice.
    ''' </summary>
    Public StartDate As Date = #1/1/1900#
    Public EndDate As Date = #1/1/9999#
    Public PerDayTerm As Double = 0
    ''' <summary>
    ''' ReadOnly fixes the list instance, but its contents are replaced by CopySettingsTo and
    ''' ReadPropertiesFromRecordSet.
    ''' </summary>
    Public ReadOnly FlowRatePaymentTerms As New List(Of FlowRatePaymentTerm)

    Public Sub New()
    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
    End Sub

    Public ReadOnly Property RecurrentPayment As RecurrentPayment
        Get
            Return CType(ModelEntity, RecurrentPayment)
        End Get
    End Property

    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        With CType(AnotherEntity, RecurrentPaymentProperties)
            .CurrencyUnit = CurrencyUnit
            .CashFlowName = CashFlowName
            .StartDate = StartDate
            .EndDate = EndDate
            .PerDayTerm = PerDayTerm
            ' Clearing first means the target keeps none of its earlier terms; each copied term is
            ' built with the target as its parent.
            .FlowRatePaymentTerms.Clear()
            For Each Term As FlowRatePaymentTerm In FlowRatePaymentTerms
                Term.CopySettingsTo(New FlowRatePaymentTerm(CType(AnotherEntity, RecurrentPaymentProperties)))
            Next
        End With
    End Sub

    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Dim Insertion As New SqlInsertion(Database) With {.TableName = "RecurrentPayments"}
        ' Run is declared here but not set in WritePropertiesToSqlInsertion below, which fills the
        ' other fields.
        Insertion.AddField("Run", Nothing, FutureDataType.ftString)
        Insertion.AddField("PaymentName", Nothing, FutureDataType.ftString)
        Insertion.AddField("CurrencyUnit", Nothing, FutureDataType.ftString)
        Insertion.AddField("CashFlowName", Nothing, FutureDataType.ftString)
        Insertion.AddField("StartDate", Nothing, FutureDataType.ftDate)
        Insertion.AddField("EndDate", Nothing, FutureDataType.ftDate)
        Insertion.AddField("PerDayTerm", Nothing, FutureDataType.ftdouble)
        Return Insertion
    End Function

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            ' The entity's Name is written as PaymentName, and the same Name is matched against
            ' ParentPayment when terms are read back, so a rename must keep both in step.
            .ChangeValue("PaymentName", Name)
            .ChangeValue("CurrencyUnit", CurrencyUnit)
            .ChangeValue("CashFlowName", CashFlowName)
            .ChangeValue("StartDate", StartDate)
            .ChangeValue("EndDate", EndDate)
            .ChangeValue("PerDayTerm", PerDayTerm)
        End With
    End Sub

    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
        ' The base call writes the payment row first; each term then writes its own rows for the
        ' same RunID.
        MyBase.WritePropertiesToDatabase(Database, RunID)
        For Each Term As FlowRatePaymentTerm In FlowRatePaymentTerms
            Term.WritePropertiesToDatabase(Database, RunID)
        Next
    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        ' A null column keeps the field's current value, so a fresh object keeps its defaults, for
        ' example "USD".
        CurrencyUnit = RemoveDBNullsFromString(RS.Fields("CurrencyUnit").Value, CurrencyUnit)
        CashFlowName = RemoveDBNullsFromString(RS.Fields("CashFlowName").Value, CashFlowName)
        StartDate = RemoveDBNullsFromDate(RS.Fields("StartDate").Value, StartDate)
        EndDate = RemoveDBNullsFromDate(RS.Fields("EndDate").Value, EndDate)
        ' Unlike the other fields, a null PerDayTerm resets to 0.0 rather than keeping the current
        ' value.
        PerDayTerm = RemoveDBNulls(RS.Fields("PerDayTerm").Value, 0.0)
        FlowRatePaymentTerms.Clear()
        Dim TermRows As DataTable = Scenario.RowsOfRun(DatabaseToRead, "FlowRatePaymentTerms", RunID, "ParentPayment", Name)
        ' Sorting by IndexNumber, and copying the sorted view with ToTable, makes terms be
        ' recreated in their stored order, not database row order.
        TermRows.DefaultView.Sort = "IndexNumber"
        Dim Terms As New FutureRecordSet(TermRows.DefaultView.ToTable)
        Do While Not Terms.EOF
            Dim Term As New FlowRatePaymentTerm(Me)
            Term.ReadPropertiesFromRecordSet(Terms)
            Terms.MoveNext()
        Loop
        Terms.Close()
    End Sub

End Class
