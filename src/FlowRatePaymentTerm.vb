''' <summary>
''' Holds one tiered charge on a recurrent payment, a price per unit of one flow rate between
''' optional bounds, and keeps itself in its parent's FlowRatePaymentTerms list, whose order is its
''' IndexNumber. RateType, IndexNumber and the database methods all reach through that parent, so
''' they fail once Delete clears it. WritePropertiesToDatabase saves one row into the table that
''' GetSqlInsertion describes, and ReadPropertiesFromRecordSet restores it and can move the term to
''' another payment.
''' </summary>
Public Class FlowRatePaymentTerm

  'The following variable is always a reference to the one in the Model
  Private m_ParentPaymentProps As RecurrentPaymentProperties

  Public PaymentPerUnit As Double = 1.0

  ''' <summary>
  ''' NaN marks a bound that is not set, and ReadPropertiesFromRecordSet maps database nulls back to
  ''' NaN.
  ''' </summary>
  Public AppliesFromRate As Double = Double.NaN
  Public AppliesUpToRate As Double = Double.NaN

  Public Remarks As String = ""

  Public Name As String = ""

  Public Enum FlowRateTypes
    OilRate
    WaterRate
    LiquidRate
    TotalGasRate
    ProdGasRate
    LiftGasRate
  End Enum
  Private m_RateType As FlowRateTypes
  ''' <summary>
  ''' Copies the RateType that the getter reports, so in an injection network the forced type is
  ''' passed on; the parent link and list position stay as they are.
  ''' </summary>
  Friend Sub CopySettingsTo(ByVal AnotherFlowRatePaymentTerm As FlowRatePaymentTerm)
    With AnotherFlowRatePaymentTerm
      .Name = Name
      .RateType = RateType
      .PaymentPerUnit = PaymentPerUnit
      .AppliesFromRate = AppliesFromRate
      .AppliesUpToRate = AppliesUpToRate
      .Remarks = Remarks
    End With
  End Sub

  Friend ReadOnly Property PhysicalQuantity() As PhysicalQuantityList
    Get
      Select Case RateType
        Case FlowRateTypes.LiquidRate, FlowRateTypes.OilRate, FlowRateTypes.WaterRate
          PhysicalQuantity = PhysicalQuantityList.ftLiquidRate
        Case FlowRateTypes.LiftGasRate, FlowRateTypes.ProdGasRate, FlowRateTypes.TotalGasRate
          PhysicalQuantity = PhysicalQuantityList.ftGasRate
        Case Else
          Throw New ApplicationException("Unexpected flow rate type. Please contact Robin Sample")
      End Select
    End Get
  End Property

  Public Property RateType() As FlowRateTypes
    Get
      RateType = m_RateType
      ' The stored type is overridden by the network: a gas injection network always reports
      ' TotalGasRate and a water injection network always reports WaterRate. The setter still
      ' stores what it is given, and that value returns if the network type changes.
      Select Case ParentPaymentProps.RecurrentPayment.ParentNode.ParentNetwork.NetworkType
        Case Network.NetworkTypeList.ftGasInjection
          RateType = FlowRateTypes.TotalGasRate
        Case Network.NetworkTypeList.ftWaterInjection
          RateType = FlowRateTypes.WaterRate
      End Select
    End Get
    Set(ByVal value As FlowRateTypes)
      m_RateType = value
    End Set
  End Property

  Public ReadOnly Property ParentPaymentProps() As RecurrentPaymentProperties
    Get
      ParentPaymentProps = m_ParentPaymentProps
    End Get
  End Property

  Friend Shared Function GetSqlInsertion(ByVal ForDatabase As FUTUREDatabase) As SqlInsertion

    GetSqlInsertion = New SqlInsertion(ForDatabase)
    With GetSqlInsertion
      ' These field names are the keys that WritePropertiesToDatabase passes to ChangeValue and
      ' that ReadPropertiesFromRecordSet reads, so a rename must be made in all three.
      .TableName = "FlowRatePaymentTerms"
      .AddField("Run", Nothing, FutureDataType.ftString)
      .AddField("ParentPayment", Nothing, FutureDataType.ftString)
      .AddField("Name", Nothing, FutureDataType.ftString)
      .AddField("IndexNumber", Nothing, FutureDataType.ftInteger)
      .AddField("RateType", Nothing, FutureDataType.ftString)
      .AddField("PaymentPerUnit", Nothing, FutureDataType.ftdouble)
      .AddField("AppliesFromRate", Nothing, FutureDataType.ftdouble)
      .AddField("AppliesUpToRate", Nothing, FutureDataType.ftdouble)
      .AddField("Remarks", Nothing, FutureDataType.ftMemo)

    End With

  End Function

  Friend Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
    With Database.SqlInsertionForFlowRatePaymentTerms
      .ChangeValue("Run", RunID)
      .ChangeValue("ParentPayment", ParentPaymentProps.RecurrentPayment.Name)
      .ChangeValue("Name", Name)
      .ChangeValue("IndexNumber", IndexNumber)
      .ChangeValue("RateType", RateType.ToString)
      .ChangeValue("PaymentPerUnit", PaymentPerUnit)
      .ChangeValue("AppliesFromRate", AppliesFromRate)
      .ChangeValue("AppliesUpToRate", AppliesUpToRate)
      .ChangeValue("Remarks", Remarks)

      .SubmitCurrentValuesToGroup()

    End With

  End Sub

  Friend Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)
    Dim ParentPayName As String = RS.Fields("ParentPayment").Value
    ' For a row of another payment, the term leaves the old parent's list before
    ' m_ParentPaymentProps is replaced. The old properties' scenario then selects the new
    ' payment's properties for that same scenario.
    If ParentPaymentProps.RecurrentPayment.Name = ParentPayName Then
      'Aware that the RecurrentPayment object is already known
    Else
      'Find out from which recurrent payment this is referring
      ' and use the corresponding properties:
      Dim lParent As RecurrentPayment = ParentPaymentProps.RecurrentPayment.ParentModel.RecurrentPaymentFoundFromName(ParentPayName, True)
      ParentPaymentProps.FlowRatePaymentTerms.Remove(Me)
      m_ParentPaymentProps = lParent(ParentPaymentProps.ParentScenario)
      m_ParentPaymentProps.FlowRatePaymentTerms.Add(Me)
    End If

    ' This is set after any move, so the position is taken in the new parent's list, and the
    ' default name below uses it.
    IndexNumber = RS.Fields("IndexNumber").Value
    Name = RemoveDBNullsFromString(RS.Fields("Name").Value, "Item_" & IndexNumber.ToString)
    ' Parsing ignores case and writes the stored type, so the getter may still report the
    ' network's forced type.
    RateType = [Enum].Parse(RateType.GetType, RS.Fields("RateType").Value, True)
    PaymentPerUnit = RemoveDBNulls(RS.Fields("PaymentPerUnit").Value, 1.0)
    AppliesFromRate = RemoveDBNulls(RS.Fields("AppliesFromRate").Value, Double.NaN)
    AppliesUpToRate = RemoveDBNulls(RS.Fields("AppliesUpToRate").Value, Double.NaN)
    Remarks = RemoveDBNullsFromString(RS.Fields("Remarks").Value, "")
  End Sub

  Public Sub New(ByVal Parent_Payment As RecurrentPaymentProperties)
    ' The term is added before the name is built, so Count includes it: with two existing terms
    ' Count becomes 3 and the name is Item_2, which matches its index.
    Parent_Payment.FlowRatePaymentTerms.Add(Me)
    m_ParentPaymentProps = Parent_Payment
    Name = "Item_" & Parent_Payment.FlowRatePaymentTerms.Count - 1
  End Sub

  Friend Property IndexNumber() As Integer
    Get
      IndexNumber = ParentPaymentProps.FlowRatePaymentTerms.IndexOf(Me)
    End Get
    Set(ByVal NewIndex As Integer)
      With ParentPaymentProps.FlowRatePaymentTerms
        If .IndexOf(Me) = NewIndex Then
          'Do nothing
        Else
          ' NewIndex counts positions after the removal: in [A, B, C], setting A to 2 first gives
          ' [B, C], and inserting at 2 then gives [B, C, A].
          .Remove(Me)
          .Insert(NewIndex, Me)
        End If
      End With
    End Set
  End Property

  Public Sub Delete()
    ' Guards a repeated Delete, which would otherwise fail on the cleared parent.
    If ParentPaymentProps Is Nothing = False Then
      ParentPaymentProps.FlowRatePaymentTerms.Remove(Me)
      m_ParentPaymentProps = Nothing
    End If
  End Sub

End Class
