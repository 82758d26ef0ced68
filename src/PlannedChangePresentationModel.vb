' Presents the editable fields of a planned change as strings for a GUI, reading and writing a
' PlannedChangeProperties object reached through the inherited ScenarioEntity. Numeric fields pass
' through the base class's ConvertFromFieldToGuiUnitsString and ConvertFromGuiStringToFieldUnits
' with a physical quantity type and scale arguments. Node names are resolved through
' ParentModel.NodeFoundFromName, and pipelines through the model database. Several fields depend
' on whether the modified entity is a head node or a well: the getter then returns "#NA" and the
' setter ignores input. Every accessor goes through the casts below, so Initialize, which per its
' comment readies scenarioEntity, must run first.
Imports Microsoft.VisualBasic.CompilerServices
Imports FutureUtilities

Public Class PlannedChangePresentationModel
    Inherits ModificationPresentationModel
    '
    ' Constructor
    '
    Public Sub New()
        MyBase.New
    End Sub
    Public Overrides Sub Initialize(ByVal baseEntityInScenario As EntityInScenario)
        MyBase.Initialize(baseEntityInScenario) ' do to set flags and make sure scenarioEntity is ready.
    End Sub
    ''' <summary>
    ''' Casts ModelEntity to PlannedChange; CType throws InvalidCastException if the entity is
    ''' another type. Only the PipelineName getter uses it.
    ''' </summary>
    Private ReadOnly Property MyPlannedChange() As PlannedChange
        Get
            Return CType(ModelEntity, PlannedChange)
        End Get
    End Property
    ''' <summary>
    ''' Casts ScenarioEntity to the properties object that every field below reads and writes, so
    ''' edits land there and not on ModelEntity.
    ''' </summary>
    Private ReadOnly Property MyPlannedChangeProperties() As PlannedChangeProperties
        Get
            Return CType(ScenarioEntity, PlannedChangeProperties)
        End Get
    End Property
    '
    ' NewParentNodeName
    '
    Public Property NewParentNodeName() As String
        Get
            ' For a head node this field does not apply: the getter shows "#NA" and the setter
            ' leaves the stored node untouched.
            If IsEntityForModificationAHeadNode Then
                Return "#NA"
            Else
                Dim nnode As Node
                nnode = MyPlannedChangeProperties.NewParentNode
                If Not nnode Is Nothing Then
                    Return nnode.Name
                Else
                    ' An empty string means no new parent node is set.
                    Return ""
                End If
            End If
        End Get
        Set(ByVal Value As String)
            If Not IsEntityForModificationAHeadNode Then
                Dim nnode As Node
                ' The typed name is resolved to a Node and stored; the getter shows it again
                ' through Node.Name, so the round trip depends on the lookup matching the name.
                nnode = ParentModel.NodeFoundFromName(Value, False, False)
                MyPlannedChangeProperties.NewParentNode = nnode
            End If
        End Set
    End Property
    '
    ' NewStepParentNodeName
    '
    Public Property NewStepParentNodeName() As String
        Get
            ' Same head-node rule as NewParentNodeName, but backed by the separate NewStepParent
            ' field.
            If IsEntityForModificationAHeadNode Then
                Return "#NA"
            Else
                Dim nnode As Node
                nnode = MyPlannedChangeProperties.NewStepParent
                If Not nnode Is Nothing Then
                    Return nnode.Name
                Else
                    Return ""
                End If
            End If
        End Get
        Set(ByVal Value As String)
            If Not IsEntityForModificationAHeadNode Then
                Dim nnode As Node
                nnode = ParentModel.NodeFoundFromName(Value, False, False)
                MyPlannedChangeProperties.NewStepParent = nnode
            End If
        End Set
    End Property
    '
    ' NewUptime
    '
    Public Property NewUptime() As String
        Get
            ' The uptime factor uses the ftOther quantity type with both scale arguments at 1.
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.NewUptimeFactor, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(ByVal Value As String)
            MyPlannedChangeProperties.NewUptimeFactor = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
        End Set
    End Property
    '
    ' AbandonmentOilRate
    '
    Public Property AbandonmentOilRate() As String
        Get
            ' Oil rate uses the ftLiquidRate type with scale 1 in both directions, unlike the gas
            ' rate below.
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.AbandonmentOilRate, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Get
        Set(ByVal Value As String)
            MyPlannedChangeProperties.AbandonmentOilRate = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftLiquidRate, 1, 1)
        End Set
    End Property
    '
    ' AbandonmentGasRate
    '
    Public Property AbandonmentGasRate() As String
        Get
            ' The getter passes 0.001 and the setter 1000, reciprocals of each other. The two must
            ' change together, or a value read and written back unchanged would be stored at a
            ' different size.
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.AbandonmentGasRate, PhysicalQuantityList.ftGasRate, 0.001, 1)
        End Get
        Set(ByVal Value As String)
            MyPlannedChangeProperties.AbandonmentGasRate = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGasRate, 1000, 1)
        End Set
    End Property
    '
    ' MinimumTotalGasToLiquidRatio
    '
    Public Property MinimumTotalGasToLiquidRatio() As String
        Get
            ' The minimum ratio is kept in TGLRConstraint and uses the same ftGOR quantity type as
            ' AbandonmentGOR.
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.TGLRConstraint, PhysicalQuantityList.ftGOR, 1, 1)
        End Get
        Set(ByVal Value As String)
            MyPlannedChangeProperties.TGLRConstraint = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGOR, 1, 1)
        End Set
    End Property
    '
    ' AbandonmentWaterCut
    '
    Public Property AbandonmentWaterCut() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.AbandonmentWaterCut, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(ByVal Value As String)
            MyPlannedChangeProperties.AbandonmentWaterCut = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
        End Set
    End Property
    '
    ' AbandonmentGOR
    '
    Public Property AbandonmentGOR() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.AbandonmentPGOR, PhysicalQuantityList.ftGOR, 1, 1)
        End Get
        Set(ByVal Value As String)
            MyPlannedChangeProperties.AbandonmentPGOR = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftGOR, 1, 1)
        End Set
    End Property
    '
    ' PI value
    '
    Public Property NewPI() As String
        Get
            If IsEntityForModificationAWell Then
                ' 1.0E+20 marks an unset PI. Any stored value at or above it shows as blank, and
                ' the setter stores exactly 1.0E+20 for empty text. For example, clearing the cell
                ' stores 1e20, which reads back as "". Non-wells show "#NA".
                If MyPlannedChangeProperties.NewPi < 1.0E+20 Then
                    Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.NewPi, PhysicalQuantityList.ftLiquidProdIndex, 1, 1)
                Else
                    Return ""
                End If
            Else
                Return "#NA"
            End If
        End Get
        Set(ByVal Value As String)
            If IsEntityForModificationAWell Then
                If Value = "" Then
                    MyPlannedChangeProperties.NewPi = 1.0E+20
                Else
                    ' Non-empty text is converted as a liquid productivity index. Text that
                    ' happens to equal the sentinel after conversion would also read back as
                    ' blank.
                    MyPlannedChangeProperties.NewPi = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftLiquidProdIndex, 1, 1)
                End If
            End If
        End Set
    End Property
    '
    ' Manifold or bottom hole pressure
    '
    Public Property ManifoldOrBottomHolePressure() As String
        Get
            ' Both pressure fields use ftPressure with scale 1; which pressure is meant is up to
            ' the consumer of NewBhp and NewThp.
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.NewBhp, PhysicalQuantityList.ftPressure, 1, 1)
        End Get
        Set(ByVal Value As String)
            MyPlannedChangeProperties.NewBhp = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftPressure, 1, 1)
        End Set
    End Property
    '
    ' PipeEndOrTubingHeadPressure
    '
    Public Property PipeEndOrTubingHeadPressure() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.NewThp, PhysicalQuantityList.ftPressure, 1, 1)
        End Get
        Set(ByVal Value As String)
            MyPlannedChangeProperties.NewThp = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftPressure, 1, 1)
        End Set
    End Property
    '
    ' Well reserves multiplier factor
    '
    Public Property ReservesMultiplier() As String
        Get
            If IsEntityForModificationAWell Then
                ' ToString and the setter's Double.TryParse both use the current culture, so the
                ' displayed text parses back on the same machine.
                Return MyPlannedChangeProperties.ReservesMultiplier.ToString
            Else
                Return "#NA"
            End If
        End Get
        Set(ByVal Value As String)
            If (IsEntityForModificationAWell) Then
                ' TryParse writes into a local, and the stored multiplier is assigned only when
                ' the text parses.
                Dim parsed As Double
                If Double.TryParse(Value, parsed) Then
                    MyPlannedChangeProperties.ReservesMultiplier = parsed
                End If
            End If
        End Set
    End Property
    '
    ' Well value multiplier factor
    '
    Public Property ValueMultiplier() As String
        Get
            If IsEntityForModificationAWell Then
                Return MyPlannedChangeProperties.ValueMultiplier.ToString
            Else
                Return "#NA"
            End If
        End Get
        Set(ByVal Value As String)
            If (IsEntityForModificationAWell) Then
                Dim parsed As Double
                ' Text that does not parse is ignored silently, and the previous multiplier stays.
                If Double.TryParse(Value, parsed) Then MyPlannedChangeProperties.ValueMultiplier = parsed
            End If
        End Set
    End Property

    '
    ' Well power used multiplier factor
    '
    Public Property PowerUsedMultiplier() As String
        Get
            ' Unlike the other multipliers, this one has no well or head-node check, so it is
            ' readable and writable for every entity type.
            Return MyPlannedChangeProperties.PowerUsedMultiplier.ToString
        End Get
        Set(ByVal Value As String)
            Dim parsed As Double
            If Double.TryParse(Value, parsed) Then MyPlannedChangeProperties.PowerUsedMultiplier = parsed
        End Set
    End Property

    '
    ' GHG multiplier factor
    '
    Public Property GHGMultiplier() As String
        Get
            ' The reverse of the well-only multipliers: GHG applies only to non-wells, and wells
            ' show "#NA".
            If Not IsEntityForModificationAWell Then
                Return MyPlannedChangeProperties.GhgMultiplier.ToString
            Else
                Return "#NA"
            End If
        End Get
        Set(ByVal Value As String)
            If (Not IsEntityForModificationAWell) Then
                Dim parsed As Double
                If Double.TryParse(Value, parsed) Then MyPlannedChangeProperties.GhgMultiplier = parsed
            End If
        End Set
    End Property

    '
    ' FuelConsumption multiplier factor
    '
    Public Property FuelConsumptionMultiplier() As String
        Get
            ' Same non-well rule as GHGMultiplier; unparsable text leaves the old value.
            If Not IsEntityForModificationAWell Then
                Return MyPlannedChangeProperties.FuelConsumptionMultiplier.ToString
            Else
                Return "#NA"
            End If
        End Get
        Set(ByVal Value As String)
            If (Not IsEntityForModificationAWell) Then
                Dim parsed As Double
                If Double.TryParse(Value, parsed) Then MyPlannedChangeProperties.FuelConsumptionMultiplier = parsed
            End If
        End Set
    End Property

    '
    ' Pipeline short name
    '
    Public Property PipelineName() As String
        Get
            ' An empty PipelineId means no pipeline. An id that the database does not resolve also
            ' falls through to "", so the getter never returns Nothing.
            If Not MyPlannedChangeProperties.PipelineId = "" Then
                Dim datapipe As DatabasePipeline
                ' The getter reaches the database through the planned change's own ParentModel,
                ' while the setter uses this presentation model's ParentModel.
                datapipe = MyPlannedChange.ParentModel.Database.DatabasePipelineFromId(MyPlannedChangeProperties.PipelineId)
                If Not datapipe Is Nothing Then
                    Return datapipe.LongName
                End If
            End If
            Return ""

        End Get
        Set(ByVal Value As String)
            ' Empty text clears the link by storing an empty id, which the getter then shows as
            ' "".
            If Value = "" Then
                MyPlannedChangeProperties.PipelineId = ""
            Else
                Dim datapipe As DatabasePipeline
                ' The long name is mapped to a database pipeline and its ID stored. This pairs
                ' with the getter, which maps the id back to LongName.
                datapipe = ParentModel.Database.DatabasePipelineFromLongName(Value, True)
                MyPlannedChangeProperties.PipelineId = datapipe.ID
            End If

        End Set
    End Property

    '
    ' OilFractionToStepParent
    '
    Public Property OilFractionToStepParent() As String
        Get
            ' The fraction getters always return the stored value, even when the setter would
            ' refuse a change.
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.OilFractionToStepParent, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(ByVal Value As String)
            ' Writes happen only while IsFractionsToStepParentChangeableConstants is true.
            ' Otherwise the input is dropped, with no error.
            If MyPlannedChangeProperties.IsFractionsToStepParentChangeableConstants Then
                MyPlannedChangeProperties.OilFractionToStepParent = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
            End If
        End Set
    End Property
    '
    ' WaterFractionToStepParent
    '
    Public Property WaterFractionToStepParent() As String
        Get
            ' Water fraction is dimensionless ftOther with scale 1, like the oil and gas
            ' fractions.
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.WaterFractionToStepParent, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(ByVal Value As String)
            If MyPlannedChangeProperties.IsFractionsToStepParentChangeableConstants Then
                MyPlannedChangeProperties.WaterFractionToStepParent = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
            End If
        End Set
    End Property
    '
    ' GasFractionToStepParent
    '
    Public Property GasFractionToStepParent() As String
        Get
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.GasFractionToStepParent, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(ByVal Value As String)
            If MyPlannedChangeProperties.IsFractionsToStepParentChangeableConstants Then
                MyPlannedChangeProperties.GasFractionToStepParent = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
            End If
        End Set
    End Property
    '
    ' UDFFractionToStepParent
    '
    Public Property UDFFractionToStepParent() As String
        Get
            ' All four fraction setters (oil, water, gas, UDF) test the same flag, so they are
            ' editable together or not at all.
            Return ConvertFromFieldToGuiUnitsString(MyPlannedChangeProperties.UDFFractionToStepParent, PhysicalQuantityList.ftOther, 1, 1)
        End Get
        Set(ByVal Value As String)
            If MyPlannedChangeProperties.IsFractionsToStepParentChangeableConstants Then
                MyPlannedChangeProperties.UDFFractionToStepParent = ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 1, 1)
            End If
        End Set
    End Property

End Class
