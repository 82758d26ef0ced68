''' <summary>
''' Exposes a single activity to the GUI as text and flag properties, layered on the shared activity
''' presentation base. The group-link and lag properties read and write the activity's scenario
''' properties only while it belongs to an activity group, returning "#NA" otherwise. The read-only
''' flags tell the GUI when the group and date fields may be edited. Constraint properties pass
''' stored values through the unit conversion helpers with a quantity type and scale factors for
''' each kind of value.
''' </summary>
Public MustInherit Class ActivityPresentationModel
    Inherits ActivityBasePresentationModel

    Protected Sub New()
        MyBase.New

    End Sub

    Public Overrides Sub Initialize(BaseEntityInScenario As EntityInScenario)
        MyBase.Initialize(BaseEntityInScenario)

    End Sub

    ''' <summary>
    ''' Implicit conversion of ModelEntity, so the wrapped entity must be an Activity;
    ''' MyActivityProperties likewise needs ScenarioEntity to be ActivityProperties.
    ''' </summary>
    Private ReadOnly Property MyActivity() As Activity
        Get
            Return Me.ModelEntity
        End Get
    End Property

    Private ReadOnly Property MyActivityProperties() As ActivityProperties
        Get
            Return Me.ScenarioEntity
        End Get
    End Property

#Region "Properties exposed to the gui"


    Public Property ActivityGroupName() As String
        Get
            ' The local shadows the private property of the same name, so the model entity is
            ' fetched only once.
            Dim MyActivity As Activity = Me.MyActivity
            If MyActivity.ActivityGroup IsNot Nothing Then
                Return MyActivity.ActivityGroup.Name
            Else
                Return ""
            End If
        End Get
        Set(Value As String)
            ' A case-insensitive comparison with the current name skips the lookup when nothing
            ' really changed, so retyping "North" as "north" keeps the group. With no group the
            ' current name is "", so an empty value also does nothing.
            If Not String.Equals(Value, Me.ActivityGroupName, StringComparison.OrdinalIgnoreCase) Then
                With Me.MyActivity
                    ' The lookup result replaces the group as-is, without a check.
                    .ActivityGroup = .ParentModel.ActivityGroupFoundFromName(Value, False)
                End With
            End If
        End Set
    End Property

    Public ReadOnly Property IsActivityGroupReadOnly() As Boolean
        Get
            ' A work-sequence member is always locked. Otherwise an activity already in a group
            ' stays editable so it can be moved, while one outside any group is locked only when
            ' IsAssignableToAnActivityGroup says it cannot join one.
            If Me.MyActivityProperties.ImplementationWork IsNot Nothing Then
                Return True
            Else
                If Me.MyActivity.ActivityGroup Is Nothing AndAlso Not Me.MyActivity.IsAssignableToAnActivityGroup Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Group membership is read from the model entity; the link and lag properties below use it to
    ''' gate every read and write.
    ''' </summary>
    Public ReadOnly Property IsAssignedToActivityGroup() As Boolean
        Get
            Return Me.MyActivity.ActivityGroup IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property AreDatesReadOnly() As Boolean
        Get
            ' Dates are locked when the activity is in a work sequence or in an activity group;
            ' only a free-standing activity may have its dates edited here.
            If Me.IsPartOfWorkSequence Then
                Return True
            Else
                If Me.MyActivity.ActivityGroup IsNot Nothing Then Return True
                Return False
            End If
        End Get
    End Property

    Public Property OmitFromImpactReport() As Boolean
        Get
            Return Me.MyActivity.OmitFromImpactReport
        End Get
        Set(Value As Boolean)
            ' Stored on the model entity, not on the scenario properties.
            Me.MyActivity.OmitFromImpactReport = Value
        End Set
    End Property

    Public Property ActivityGroupStartLinkText() As String
        Get
            ' Outside a group the GUI sees "#NA" and the setter ignores writes.
            If Not Me.IsAssignedToActivityGroup Then Return "#NA"
            If Me.MyActivityProperties.StartLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd Then
                Return "Link to Group End"
            Else
                Return "Link to Group Start"
            End If
        End Get
        Set(Value As String)
            If Not Me.IsAssignedToActivityGroup Then Exit Property
            ' Only the exact text "Link to Group Start" picks the start linkage; any other value,
            ' including "#NA", sets the end linkage.
            If Value = "Link to Group Start" Then
                Me.MyActivityProperties.StartLinkage = ActivityProperties.LinkageToGroup.ToGroupStart
            Else
                Me.MyActivityProperties.StartLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd
            End If
        End Set
    End Property
    Public Property ActivityGroupStartLagText() As String
        Get
            If Not Me.IsAssignedToActivityGroup Then Return "#NA"
            ' The lag is shown with Double.ToString, so it follows the current culture, as the
            ' parse in the setter does.
            Return Me.MyActivityProperties.StartLag.ToString
        End Get
        Set(Value As String)
            If Not Me.IsAssignedToActivityGroup Then Exit Property
            Dim Val As Double
            ' Text that fails to parse resets the lag to 0 rather than keeping the old value, so
            ' "abc" stores 0 and "2.5" stores 2.5.
            If Double.TryParse(Value, Val) Then
                Me.MyActivityProperties.StartLag = Val
            Else
                Me.MyActivityProperties.StartLag = 0
            End If
        End Set
    End Property


    Public Property ActivityGroupEndLinkText() As String
        Get
            If Not Me.IsAssignedToActivityGroup Then Return "#NA"
            ' Mirrors the start-link pair but reads and writes CompletionLinkage.
            If Me.MyActivityProperties.CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd Then
                Return "Link to Group End"
            Else
                Return "Link to Group Start"
            End If
        End Get
        Set(Value As String)
            If Not Me.IsAssignedToActivityGroup Then Exit Property
            ' As with the start link, anything other than "Link to Group Start" selects the end
            ' linkage.
            If Value = "Link to Group Start" Then
                Me.MyActivityProperties.CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupStart
            Else
                Me.MyActivityProperties.CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd
            End If
        End Set
    End Property
    Public Property ActivityGroupEndLagText() As String
        Get
            If Not Me.IsAssignedToActivityGroup Then Return "#NA"
            Return Me.MyActivityProperties.CompletionLag.ToString
        End Get
        Set(Value As String)
            If Not Me.IsAssignedToActivityGroup Then Exit Property
            Dim Val As Double
            ' Same parsing rule as the start lag: unparsable text sets the completion lag to 0.
            If Double.TryParse(Value, Val) Then
                Me.MyActivityProperties.CompletionLag = Val
            Else
                Me.MyActivityProperties.CompletionLag = 0
            End If
        End Set
    End Property

    Public Property MaxWellCount() As String
        Get
            ' The same quantity type and factor go to both the read and the write helper, a
            ' pattern the dimensionless constraints below repeat.
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.MaxWellCount, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(Value As String)
            ' Parsing and bad-input handling are left to ConvertFromGuiStringToFieldUnits; this
            ' setter assigns whatever it returns.
            Me.MyActivityProperties.MaxWellCount = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
        End Set
    End Property

    Public Property OilRateConstraint() As String
        Get
            ' Liquid rates use ftLiquidRate with factor 1 in both directions.
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.OilConstraint, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.OilConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Set
    End Property
    Public Property WaterRateConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.WaterConstraint, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.WaterConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Set
    End Property
    Public Property LiquidRateConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.LiquidConstraint, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.LiquidConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Set
    End Property

    Public Property TotalGasRateConstraint() As String
        Get
            ' Gas rates pass 0.001 to the read helper and 1000 to the write helper. The two are
            ' reciprocals, and every gas-rate constraint here, including InjectionGasConstraint,
            ' uses the same pair, so any change must be made on both sides.
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.TotalGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.TotalGasConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGasRate, 1000, 1)
        End Set
    End Property
    Public Property LiftGasRateConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.LiftGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.LiftGasConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGasRate, 1000, 1)
        End Set
    End Property
    Public Property LiftGasUsedRateConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.LiftGasUsedConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.LiftGasUsedConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGasRate, 1000, 1)
        End Set
    End Property
    Public Property ProducedGasRateConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.ProdGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.ProdGasConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGasRate, 1000, 1)
        End Set
    End Property
    Public Property UDFRateConstraint() As String
        Get
            ' The quantity type and factor come from ParentModel on each call. The write side
            ' passes the reciprocal of the read factor, matching the gas-rate pattern, so a
            ' multiplier of 0 would make the write factor infinite.
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.UdfConstraint, ParentModel.UdfRatePhysicalQuantity, ParentModel.UdfRateFieldToMetricConversionMultiplier, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.UdfConstraint = ConvertFromGuiStringToFieldUnits(Value, ParentModel.UdfRatePhysicalQuantity, 1 / Me.ParentModel.UdfRateFieldToMetricConversionMultiplier, 1)
        End Set
    End Property

    Public Property WaterCutConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.WaterCutConstraint, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.WaterCutConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
        End Set
    End Property
    Public Property TGORConstraint() As String
        Get
            ' TGOR and PGOR share ftGOR with factor 1 in both directions.
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.TGORConstraint, PhysicalQuantityList.ftGOR, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.TGORConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGOR, 1, 1)
        End Set
    End Property
    Public Property PGORConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.PGORConstraint, PhysicalQuantityList.ftGOR, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.PGORConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGOR, 1, 1)
        End Set
    End Property
    Public Property CO2FractionConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.CO2FractionConstraint, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.CO2FractionConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
        End Set
    End Property
    Public Property H2SFractionConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.H2SFractionConstraint, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.H2SFractionConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
        End Set
    End Property

    Public Property InjectionGasConstraint() As String
        Get
            ' Injection gas follows the 0.001/1000 gas-rate pair, and injection water follows the
            ' liquid-rate settings.
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.InjectionGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.InjectionGasConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGasRate, 1000, 1)
        End Set
    End Property
    Public Property InjectionWaterConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.InjectionWaterConstraint, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.InjectionWaterConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Set
    End Property

    Public Property PowerSuppliedConstraint() As String
        Get
            ' The power and GHG constraints are passed as ftOther with factor 1.
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.PowerSuppliedConstraint, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.PowerSuppliedConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
        End Set
    End Property
    Public Property GhgConstraint() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(Me.MyActivityProperties.GhgConstraint, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(Value As String)
            Me.MyActivityProperties.GhgConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
        End Set
    End Property

#End Region

End Class
