''' <summary>
''' Property-grid model for one reservoir. Every value is exposed as text in the user's units. A
''' value that does not apply to the current production model or decline equation reads as "#NA",
''' and writes to it are ignored, so the grid can show every row whatever the model type.
''' </summary>
Public Class ReservoirPresentationModel
    Inherits ScenarioEntityPresentationModel
    Implements IPrimaryEntityPictogramPM

#Region "Pictogram interface -----------------------------------------"

    '''-------------------------
    ''' Pictogram properties...
    '''-------------------------

    Private ReadOnly Property MyPictogram As PictogramModel
        Get
            ' DirectCast throws InvalidCastException if the model entity does not implement
            ' IEntityWithPrimaryDiagram. Every pictogram property depends on this cast.
            Return DirectCast(Me.ModelEntity, IEntityWithPrimaryDiagram).PictogramProps
        End Get
    End Property

    ''' <summary>ShapeID Property</summary>
    Public Property ShapeID As String Implements IPrimaryEntityPictogramPM.ShapeID
        Get
            Return MyPictogram.ShapeID
        End Get
        Set(value As String)
            MyPictogram.ShapeID = value
        End Set
    End Property

    ''' <summary>FillColor Property</summary>
    Public Property FillColor As String Implements IPrimaryEntityPictogramPM.FillColor
        Get
            Return MyPictogram.FillColorName
        End Get
        Set(value As String)
            MyPictogram.FillColorName = value
        End Set
    End Property

    ''' <summary>Pictogram Size Property</summary>
    Public Property PictogramSize As String Implements IPrimaryEntityPictogramPM.PictogramSize
        Get
            Return MyPictogram.PictogramSizeAsString
        End Get
        Set(value As String)
            MyPictogram.PictogramSizeAsString = value
        End Set
    End Property

    ''' <summary>Text Color Property</summary>
    Public Property TextColor As String Implements IPrimaryEntityPictogramPM.TextColor
        Get
            Return MyPictogram.TextColorName
        End Get
        Set(value As String)
            MyPictogram.TextColorName = value
        End Set
    End Property

    ''' <summary>Text Font Property</summary>
    Public Property TextFont As String Implements IPrimaryEntityPictogramPM.TextFont
        Get
            Return MyPictogram.TextFontDescription
        End Get
        Set(value As String)
            MyPictogram.TextFontDescription = value
        End Set
    End Property

    ''' <summary>Text Position Property</summary>
    Public Property TextPosition As String Implements IPrimaryEntityPictogramPM.TextPosition
        Get
            Return MyPictogram.TextPositionAsString
        End Get
        Set(value As String)
            MyPictogram.TextPositionAsString = value
        End Set
    End Property

    ''' <summary>Parent Line Colour Property</summary>
    Public Property ParentLineColour As String Implements IPrimaryEntityPictogramPM.ParentLineColour
        Get
            Return MyPictogram.ParentLineColourName
        End Get
        Set(value As String)
            MyPictogram.ParentLineColourName = value
        End Set
    End Property

    ''' <summary>Parent Line Thickness Property</summary>
    Public Property ParentLineWidth As String Implements IPrimaryEntityPictogramPM.ParentLineWidth
        Get
            Return MyPictogram.ParentLineWidthAsString
        End Get
        Set(value As String)
            MyPictogram.ParentLineWidthAsString = value
        End Set
    End Property

    ''' <summary>Input Parent Line Colour Property</summary>
    Public Property StepParentLineColour As String Implements IPrimaryEntityPictogramPM.StepParentLineColour
        Get
            Return MyPictogram.StepParentLineColourName
        End Get
        Set(value As String)
            MyPictogram.StepParentLineColourName = value
        End Set
    End Property

    ''' <summary>Input Parent Line Width Property</summary>
    Public Property StepParentLineWidth As String Implements IPrimaryEntityPictogramPM.StepParentLineWidth
        Get
            Return MyPictogram.StepParentLineWidthAsString
        End Get
        Set(value As String)
            MyPictogram.StepParentLineWidthAsString = value
        End Set
    End Property

    ''' <summary>Diagram Left Property</summary>
    Public Property DiagramLeft As String Implements IPrimaryEntityPictogramPM.DiagramLeft
        Get
            Return MyPictogram.PictureBoxLeft.ToString()
        End Get
        Set(value As String)
            Dim SingleValue As Single
            ' TryParse and the getter's ToString both use the current culture, so a displayed
            ' value parses back. Unparseable text is ignored, and the picture keeps its old
            ' position.
            If Single.TryParse(value, SingleValue) Then
                MyPictogram.PictureBoxLeft = SingleValue
            End If
        End Set
    End Property

    ''' <summary>Diagram Top Property</summary>
    Public Property DiagramTop As String Implements IPrimaryEntityPictogramPM.DiagramTop
        Get
            Return MyPictogram.PictureBoxTop.ToString()
        End Get
        Set(value As String)
            Dim SingleValue As Single
            ' Same parsing rule as DiagramLeft: text that does not parse leaves the top position
            ' unchanged.
            If Single.TryParse(value, SingleValue) Then
                MyPictogram.PictureBoxTop = SingleValue
            End If
        End Set
    End Property
#End Region

    Public Overrides Sub Initialize(baseEntityInScenario As EntityInScenario)
        MyBase.Initialize(baseEntityInScenario)
    End Sub

    Private ReadOnly Property MyReservoir As Reservoir
        Get
            ' Links such as the field and historical production come from the model entity. The
            ' editable values below all come from ScenarioEntity.
            Return DirectCast(Me.ModelEntity, Reservoir)
        End Get
    End Property

    Private ReadOnly Property MyReservoirProperties As ReservoirProperties
        Get
            Return DirectCast(Me.ScenarioEntity, ReservoirProperties)
        End Get
    End Property

    ''' <summary>The hydrocarbon field in which the reservoir is located</summary>
    Public Property HCField As String
        Get
            ' A reservoir with no field shows an empty name.
            If MyReservoir.HCField IsNot Nothing Then
                Return MyReservoir.HCField.Name
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' The field is looked up by name on the parent model. The reservoir takes whatever
            ' that lookup returns.
            MyReservoir.HCField = MyReservoir.ParentModel.HCFieldFoundFromName(Value, False)
        End Set
    End Property

    Public Property ReservesPressureDependency As String
        Get
            ' NaN marks "not set" and is shown as an empty cell.
            If Double.IsNaN(Me.MyReservoirProperties.ReservesPressureDependency)
                Return ""
            Else
                ' The stored value is scaled by 1000 before conversion, so 0.002 reaches it as 2.
                ' The factor here and the one in the setter multiply to about 1 (14.5038 ×
                ' 0.0689476), so a value read and written back is unchanged.
                Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ReservesPressureDependency * 1000D, PhysicalQuantityList.ftOther, 14.503774389728312, 1.0)
            End If
        End Get
        Set(value As String)
            ' IsNumeric is false for empty or non-numeric text, so clearing the cell stores NaN
            ' instead of failing.
            If IsNumeric(Value)
                Me.MyReservoirProperties.ReservesPressureDependency = 0.001D * Me.ConvertFromGuiStringToFieldUnits(Value, PhysicalQuantityList.ftOther, 0.06894757, 1.0)
            Else
                Me.MyReservoirProperties.ReservesPressureDependency = Double.NaN
            End If
        End Set
    End Property

    ''' <summary>Type of production model used</summary>
    Public Property ProductionModel As String
        Get
            Select Case Me.MyReservoirProperties.ProductionModel.ProductionModelType
                ' Any production model type other than Table or Decline is shown as the well-model
                ' option.
                Case FUTURE.ProductionModel.ProductionModelTypes.Table
                    Return "Table"
                Case FUTURE.ProductionModel.ProductionModelTypes.Decline
                    Return "Decline"
                Case Else
                    Return "None (use well models)" 
            End Select
        End Get
        Set(value As String)
            ' The text must match the getter's labels. Any other text, including the "None" label,
            ' sets the type to None.
            Select Case Value
                Case "Table"
                    Me.MyReservoirProperties.ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Table
                Case "Decline"
                    Me.MyReservoirProperties.ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Decline
                Case Else
                    Me.MyReservoirProperties.ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.None
            End Select
        End Set
    End Property

    ''' <summary>Source for reservoir pressure</summary>
    Public Property ReservoirPressureSource As String
        Get
            If Me.MyReservoirProperties.MaterialBalance.UseForReservoirPressure Then
                Return "Material Balance"
            Else
                Return "Table Lookup"
            End If
        End Get
        Set(value As String)
            ' This comparison ignores case. Any text other than "Material Balance" selects table
            ' lookup.
            If Value.Equals("Material Balance", StringComparison.OrdinalIgnoreCase) Then
                Me.MyReservoirProperties.MaterialBalance.UseForReservoirPressure = True
            Else
                Me.MyReservoirProperties.MaterialBalance.UseForReservoirPressure=False
            End If
        End Set
    End Property

    Public ReadOnly Property ModelIsTable As Boolean
        Get
            Return (Me.MyReservoirProperties.ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Table)
        End Get
    End Property

    Public ReadOnly Property ModelIsDecline As Boolean
        Get
            Return (Me.MyReservoirProperties.ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Decline)
        End Get
    End Property

    ''' <summary>Runid of table used for production forecast</summary>
    Public Property TableSpectreName As String
        Get
            ' Run and entity cells apply only to the table model. Otherwise they read "#NA", and
            ' setters do nothing.
            If ModelIsTable Then
                ' A table model with no run selected shows an empty run name.
                If Me.MyReservoirProperties.ProductionModel.TableFromProfile.Run IsNot Nothing Then
                    Return Me.MyReservoirProperties.ProductionModel.TableFromProfile.Run.LongName
                Else
                    Return ""
                End If
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel.TableFromProfile
                    .SpecifyRunFromLongName(Value)
                    If .Run IsNot Nothing Then
                        ' Choosing a run whose profiles lack the current entity name clears that
                        ' name, so the table never keeps an entity taken from the previous run. If
                        ' the run name does not resolve, .Run is Nothing and the entity name is
                        ' left as it was.
                        If Not .Run.EntitiesWithProfiles.ContainsKey( Me.TableEntityName ) Then
                            Me.TableEntityName = ""
                        End If
                    End If
                End With
            End If
        End Set
    End Property

    Public ReadOnly Property TableSpectre As DatabaseRun
        Get
            If ModelIsTable Then
                Return Me.MyReservoirProperties.ProductionModel.TableFromProfile.Run
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>Entity name in input database for table used for production forecast</summary>
    Public Property TableEntityName As String
        Get
            If ModelIsTable Then
                ' Without a run there is no entity to name, so the cell reads "#NA".
                If Me.MyReservoirProperties.ProductionModel.TableFromProfile.Run IsNot Nothing Then
                    Return Me.MyReservoirProperties.ProductionModel.TableFromProfile.EntityName
                Else
                    Return "#NA"
                End If
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If ModelIsTable Then
                Me.MyReservoirProperties.ProductionModel.TableFromProfile.EntityName = Value
            End If
        End Set
    End Property

    Public Property TableLookUpBy As String
        Get
            If ModelIsTable Then
                ' The getter maps any other index variable to "Cumulative Oil". The setter must
                ' receive exactly these labels.
                Select Case Me.MyReservoirProperties.ProductionModel.Table.IndexVariable
                    Case TableIndexVariables.ftOADate
                        Return "Date"
                    Case TableIndexVariables.ftProdGas
                        Return "Cumulative Prod Gas"
                    Case Else
                        Return "Cumulative Oil"
                End Select
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If ModelIsTable Then
                Select Case Value
                    Case "Cumulative Oil"
                        Me.MyReservoirProperties.ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftOil)
                    Case "Date"
                        Me.MyReservoirProperties.ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftOADate)
                    ' The gas index is the Case Else, so "Cumulative Prod Gas" and any
                    ' unrecognised text both select it.
                    Case Else
                        Me.MyReservoirProperties.ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftProdGas)
                End Select
            End If
        End Set
    End Property

    Public Property TableJoinOption As String
        Get
            If ModelIsTable Then
                Return EnumDescriptorUtilities.GetEnumDescription(Of TableFromDbProfile.TableJoinOptions)(Me.MyReservoirProperties.ProductionModel.TableFromProfile.JoinOption)
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            Dim TableJoinOptionE As TableFromDbProfile.TableJoinOptions
            ' Text that is not a known join-option description is ignored, and the previous option
            ' is kept.
            If ModelIsTable AndAlso EnumDescriptorUtilities.TryParseEnumDescription(Of TableFromDbProfile.TableJoinOptions)(value, TableJoinOptionE) Then
                Me.MyReservoirProperties.ProductionModel.TableFromProfile.JoinOption = TableJoinOptionE
            End If
        End Set
    End Property

    Public Property TableJoinSpectreCumValue As String
        Get
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel
                    ' The unit shown depends on the index variable, but JoinTableCumulative is one
                    ' stored number. Changing the index therefore shows the same number under a
                    ' different quantity.
                    If .Table.IndexVariable = TableIndexVariables.ftProdGas Then
                        Return Me.ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftGasCumulative, 0.000000001, 0.000001)
                    ' With a date index no cumulative value applies, so the cell reads "#NA".
                    ElseIf .Table.IndexVariable = TableIndexVariables.ftOADate Then
                        Return "#NA"
                    Else
                        Return Me.ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
                    End If
                End With
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel
                    If .Table.IndexVariable = TableIndexVariables.ftProdGas Then
                        ' The factors here are the reciprocals of those in the getter (1e9 against
                        ' 1e-9, 1e6 against 1e-6), so an unedited value survives a round trip.
                        .TableFromProfile.JoinTableCumulative = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftGasCumulative, 1000000000.0, 1000000.0)
                    ElseIf .Table.IndexVariable = TableIndexVariables.ftOADate Then
                        .TableFromProfile.JoinTableCumulative = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
                    Else
                        .TableFromProfile.JoinTableCumulative = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0)
                    End If
                End With
            End If
        End Set
    End Property

    Public Property TableJoinHistoricalCumValue As String
        Get
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel
                    ' The scaling matches TableJoinSpectreCumValue; see that property for how the
                    ' index variable picks the unit.
                    If .Table.IndexVariable = TableIndexVariables.ftProdGas Then
                        Return Me.ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftGasCumulative, 0.000000001, 0.000001)
                    ElseIf .Table.IndexVariable = TableIndexVariables.ftOADate Then
                        Return "#NA"
                    Else
                        Return Me.ConvertFromFieldToGuiUnitsString(.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
                    End If
                End With
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel
                    If .Table.IndexVariable = TableIndexVariables.ftProdGas Then
                        .TableFromProfile.JoinHistoricalCumulative = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftGasCumulative, 1000000000.0, 1000000.0)
                    ElseIf .Table.IndexVariable = TableIndexVariables.ftOADate Then
                        .TableFromProfile.JoinHistoricalCumulative = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
                    Else
                        .TableFromProfile.JoinHistoricalCumulative = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0)
                    End If
                End With
            End If
        End Set
    End Property

    Public Property TableJoinSpectreDate As Date
        Get
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel
                    Return .TableFromProfile.JoinTableDate
                End With
            Else
                ' A Date cannot hold "#NA", so a fixed early date is returned when the model is
                ' not a table.
                Return New Date(1900, 1, 1)
            End If
        End Get
        Set(value As Date)
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel
                    .TableFromProfile.JoinTableDate = value
                End With
            End If
        End Set
    End Property

    Public Property TableJoinHistoricalDate As Date
        Get
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel
                    Return .TableFromProfile.JoinHistDate
                End With
            Else
                Return New Date(1900, 1, 1)
            End If
        End Get
        Set(value As Date)
            If ModelIsTable Then
                With Me.MyReservoirProperties.ProductionModel
                    .TableFromProfile.JoinHistDate = value
                End With
            End If
        End Set
    End Property

    Public ReadOnly Property IsTableJoinSpectrePointReadOnly As Boolean
        Get
            ' The descriptions are compared ordinally. TableJoinOption returns "#NA" outside the
            ' table model, so the join point is read-only there too.
            If String.Equals(Me.TableJoinOption, EnumDescriptorUtilities.GetEnumDescription(Of TableFromDbProfile.TableJoinOptions)(TableFromDbProfile.TableJoinOptions.SpecifyPoints), StringComparison.Ordinal) Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property IsTableJoinHistoricalPointReadOnly As Boolean
        Get
            If String.Equals(Me.TableJoinOption, EnumDescriptorUtilities.GetEnumDescription(Of TableFromDbProfile.TableJoinOptions)(TableFromDbProfile.TableJoinOptions.SpecifyPoints), StringComparison.Ordinal) Then
                ' The historical join point also needs historical production at run start.
                ' SpecifyPoints alone is not enough.
                If Me.MyReservoir.HistoricalProductionExistsAtRunStart Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Get
    End Property

    Public Property DeclineEquation As String
        Get
            If ModelIsDecline Then
                Return EnumDescriptorUtilities.GetEnumDescription(Of DeclineModel.DeclineEquation)(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.Equation)
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            Dim DeclineEquationE As DeclineModel.DeclineEquation
            ' An unknown equation description, or any write outside the decline model, leaves the
            ' equation unchanged.
            If ModelIsDecline AndAlso EnumDescriptorUtilities.TryParseEnumDescription(Of DeclineModel.DeclineEquation)(value, DeclineEquationE) Then
                Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineEquationE
            End If
        End Set
    End Property

    Public ReadOnly Property DeclineIsCCurve As Boolean
        Get
            ' This includes ModelIsDecline, so the parameter properties gated only on it also read
            ' "#NA" when no decline model is used.
            Return (ModelIsDecline AndAlso Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftCcurve)
        End Get
    End Property

    Public ReadOnly Property DeclineIsHyperbolic As Boolean
        Get
            Return (ModelIsDecline AndAlso Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftHyperbolic)
        End Get
    End Property

    Public Property DeclineTechnicalReserves As String
        Get
            If ModelIsDecline Then
                ' A C-curve shows MovableHCIIP; any other equation shows TechnicalUR. Switching
                ' the equation changes which stored value this one cell displays. Both are divided
                ' by 1,000,000, so 40,000,000 reaches the conversion as 40.
                If DeclineIsCCurve
                    Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.MovableHCIIP / 1000000.0, PhysicalQuantityList.ftLiquidCumulative, 1.0, 1.0)
                Else
                    Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR / 1000000.0, PhysicalQuantityList.ftLiquidCumulative, 1.0, 1.0)
                End If
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If ModelIsDecline
                ' Must pick the same field as the getter, or an entry would be written to a value
                ' the grid does not show.
                If DeclineIsCCurve
                    Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.MovableHCIIP = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0)
                Else
                    Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0)
                End If
            End If
        End Set
    End Property

    Public Property DeclinePlateauFraction As String
        Get
            If ModelIsDecline Then
                Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.PlateauFraction, PhysicalQuantityList.ftOther, 1.0, 1.0)
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If ModelIsDecline
                Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.PlateauFraction = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
            End If
        End Set
    End Property

    Public Property DeclineInitialBSW As String
        Get
            If ModelIsDecline Then
                ' Shown as the complement of the hydrocarbon cut on plateau: a cut of 0.8 displays
                ' 0.2.
                Return Me.ConvertFromFieldToGuiUnitsString(1.0 - Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.HydrocarbonCutOnPlateau, PhysicalQuantityList.ftOther, 1.0, 1.0)
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If ModelIsDecline
                Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.PlateauFraction = 1.0 - Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
            End If
        End Set
    End Property

    Public Property DeclineParameter_a As String
        Get
            If DeclineIsCCurve
                Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.ac, PhysicalQuantityList.ftOther, 1.0, 1.0)
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If DeclineIsCCurve
                Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.ac = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
            End If
        End Set
    End Property
    
    Public Property DeclineParameter_b As String
        Get
            ' Hyperbolic is tested first. The one "b" cell edits bh for hyperbolic and bc for
            ' C-curve; other equations have no b.
            If DeclineIsHyperbolic
                Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.bh, PhysicalQuantityList.ftOther, 1.0, 1.0)
            ElseIf DeclineIsCCurve
                Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.bc, PhysicalQuantityList.ftOther, 1.0, 1.0)
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If  DeclineIsHyperbolic
                Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.bh = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
            ElseIf DeclineIsCCurve
                Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.bc = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
            End If
        End Set
    End Property

    Public Property DeclineParameter_c As String
        Get
            If DeclineIsCCurve
                Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.cc, PhysicalQuantityList.ftOther, 1.0, 1.0)
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If DeclineIsCCurve
                Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.cc = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
            End If
        End Set
    End Property

    Public Property DeclineArea As String
        Get
            If DeclineIsCCurve
                Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.Area, PhysicalQuantityList.ftOther, 1.0, 1.0)
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            If DeclineIsCCurve
                Me.MyReservoirProperties.ProductionModel.OilWaterDeclineModel.CutModel.Area = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0)
            End If
        End Set
    End Property

    Public Property MatBalSTOIIP As String
        Get
            ' Stored volume is divided by 1,000,000 first: 25,000,000 reaches the conversion as
            ' 25. The setter's factor of 1,000,000 reverses this.
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.STOIIP / 1000000.0, PhysicalQuantityList.ftLiquidCumulative, 1.0, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(STOIIP:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0))
        End Set
    End Property

    Public Property MatBalGIIP As String
        Get
            ' After the division by 1,000,000, the factors 0.001 and 1.0 give overall scales of
            ' 1e-9 and 1e-6. These match the setter's 1e9 and 1e6, so a round trip keeps the
            ' stored GIIP.
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.GIIP / 1000000.0, PhysicalQuantityList.ftGasCumulative, 0.001, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(GIIP:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftGasCumulative, 1000000000.0, 1000000.0))
        End Set
    End Property
    
    Public Property MatBalWIIP As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.WIIP / 1000000.0, PhysicalQuantityList.ftLiquidCumulative, 1.0, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(WIIP:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0, 1000000.0))
        End Set
    End Property

    Public Property MatBalReservoirTemperature As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.ResTemp, PhysicalQuantityList.ftTemperature, 1.0, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(ReservoirTemperature:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftTemperature, 1.0, 1.0))
        End Set
    End Property

    Public Property MatBalInitialResPressure As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.InitResPress, PhysicalQuantityList.ftPressure, 1.0, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(InitialReservoirPressure:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftPressure, 1.0, 1.0))
        End Set
    End Property

    Public Property MatBalInitialOilFVF As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.OilFVF, PhysicalQuantityList.ftOther, 1.0, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(InitialOilFVF:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0, 1.0))
        End Set
    End Property

    Public Property MatBalInitialSolutionGOR As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.InitialSolutionGOR, PhysicalQuantityList.ftGOR, 1.0, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(InitialSolutionGOR:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftGOR, 1.0, 1.0))
        End Set
    End Property

    Public Property MatBalInitialCGR As String
        Get
            ' Shown multiplied by 1000 and stored multiplied by 0.001. A stored 0.05 displays as
            ' 50.
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.InitialCGR, PhysicalQuantityList.ftCGR, 1000.0, 1000.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(Initial_CGR:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftCGR, 0.001, 0.001))
        End Set
    End Property

    Public Property MatBalInitialBubblePointPressure As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.BubblePointPressure,PhysicalQuantityList.ftPressure, 1.0, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(InitialBubblePointPressure:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftPressure, 1.0, 1.0))
        End Set
    End Property

    Public Property MatBalOilCompressibilityAboveBubblePoint As String
        Get
            ' Same reciprocal factor pair as ReservesPressureDependency, so display and entry stay
            ' consistent.
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.OilCompressibilityAboveBubblePt, PhysicalQuantityList.ftOther, 14.503774389728312, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(OilCompressibilityAboveBubblePoint:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 0.06894757, 1.0))
        End Set
    End Property

    Public Property MatBalPoreCompressibility As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.MaterialBalance.PoreCompressibility, PhysicalQuantityList.ftOther, 14.503774389728312, 1.0)
        End Get
        Set(value As String)
            Me.UpdateMatBal(PoreCompressibility:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 0.06894757, 1.0))
        End Set
    End Property

    Public Property MatBalFGLR As String
        Get
            ' The ratio is shown only when FixedFGLR is set; otherwise the cell is empty.
            If MyReservoirProperties.MaterialBalance.FixedFGLR then
                Return Me.ConvertFromFieldToGuiUnitsString(Me.MyReservoirProperties.MaterialBalance.EquilibriumFreeGasLiquidRatio,PhysicalQuantityList.ftGOR, 1.0, 1.0)
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            Me.UpdateMatBal(EquilibriumFGLR:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftGOR, 1.0, 1.0))
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the material balance model with one or more changed inputs. An omitted argument
    ''' stays NaN and is replaced by the stored value, so callers pass only the edited value by
    ''' name. A NaN coming back from conversion is treated the same way and leaves the stored value
    ''' unchanged.
    ''' </summary>
    Private Sub UpdateMatBal(Optional STOIIP As Double = Double.NaN, _
                             Optional GIIP As Double = Double.NaN, _
                             Optional WIIP As Double = Double.NaN, _
                             Optional ReservoirTemperature As Double = Double.NaN, _
                             Optional InitialReservoirPressure As Double = Double.NaN, _
                             Optional InitialOilFVF As Double = Double.NaN, _
                             Optional InitialSolutionGOR As Double = Double.NaN, _
                             Optional Initial_CGR As Double = Double.NaN, _
                             Optional InitialBubblePointPressure As Double = Double.NaN, _
                             Optional OilCompressibilityAboveBubblePoint As Double = Double.NaN, _
                             Optional PoreCompressibility As Double = Double.NaN, _
                             Optional EquilibriumFGLR As Double = Double.NaN)
        
        With Me.MyReservoirProperties.MaterialBalance
            If Double.IsNaN(STOIIP) Then STOIIP = .STOIIP
            If Double.IsNaN(GIIP) Then GIIP = .GIIP
            If Double.IsNaN(WIIP) Then WIIP = .WIIP
            If Double.IsNaN(ReservoirTemperature) Then ReservoirTemperature = .ResTemp
            If Double.IsNaN(InitialReservoirPressure) Then InitialReservoirPressure = .InitResPress
            If Double.IsNaN(InitialOilFVF) Then InitialOilFVF = .OilFVF
            If Double.IsNaN(InitialSolutionGOR) Then InitialSolutionGOR = .InitialSolutionGOR
            If Double.IsNaN(Initial_CGR) Then Initial_CGR = .InitialCGR
            If Double.IsNaN(InitialBubblePointPressure) Then InitialBubblePointPressure = .BubblePointPressure
            If Double.IsNaN(OilCompressibilityAboveBubblePoint) Then OilCompressibilityAboveBubblePoint = .OilCompressibilityAboveBubblePt
            If Double.IsNaN(PoreCompressibility) Then PoreCompressibility = .PoreCompressibility
            If Double.IsNaN(EquilibriumFGLR) Then EquilibriumFGLR = .EquilibriumFreeGasLiquidRatio
            
            ' No field is assigned one by one. All twelve values go to SetupOilGasWaterModel
            ' together, positionally, so this order must match that method's parameter order.
            .SetupOilGasWaterModel(STOIIP,GIIP,WIIP, ReservoirTemperature, InitialReservoirPressure,InitialOilFVF,InitialSolutionGOR,Initial_CGR, InitialBubblePointPressure,OilCompressibilityAboveBubblePoint,PoreCompressibility, EquilibriumFGLR)
        End With

    End Sub

    Public Property ObjectiveFnOilValue As String
        Get
            ' 6.2898... and the setter's 0.158987 multiply to about 1, so an edited value reads
            ' back as typed.
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.OilValue, PhysicalQuantityList.ftOther, 6.289822438312567, 1.0)
        End Get
        Set(value As String)
            Me.MyReservoirProperties.OilValue = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 0.158987, 1.0)
        End Set
    End Property

    Public Property ObjectiveFnWaterProductionValue As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.WaterValue, PhysicalQuantityList.ftOther, 6.289822438312567, 1.0)
        End Get
        Set(value As String)
            Me.MyReservoirProperties.WaterValue = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 0.158987, 1.0)
        End Set
    End Property

    Public Property ObjectiveFnGasProductionValue As String
        Get
            ' 35.315 and the setter's 0.0283166 multiply to about 1, so an edited value reads back
            ' as typed.
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasValue, PhysicalQuantityList.ftOther, 35.314999996525, 1.0)
        End Get
        Set(value As String)
            Me.MyReservoirProperties.GasValue = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 0.02831657936, 1.0)
        End Set
    End Property

    Public Property ObjectiveFnWaterInjectionValue As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.WaterInjectionValue, PhysicalQuantityList.ftOther, 6.289822438312567, 1.0)
        End Get
        Set(value As String)
            Me.MyReservoirProperties.WaterInjectionValue = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 0.158987, 1.0)
        End Set
    End Property

    Public Property ObjectiveFnGasInjectionValue As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasInjectionValue, PhysicalQuantityList.ftOther, 35.314999996525, 1.0)
        End Get
        Set(value As String)
            Me.MyReservoirProperties.GasInjectionValue = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 0.02831657936, 1.0)
        End Set
    End Property

    Public Property ObjectiveFnLiftGasCost As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.LiftGasCost, PhysicalQuantityList.ftOther, 35.314999996525, 1.0)
        End Get
        Set(value As String)
            Me.MyReservoirProperties.LiftGasCost = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 0.02831657936, 1.0)
        End Set
    End Property

    Public Property GasComp_C1 As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString( MyReservoirProperties.GasComposition.C1, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(C1:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_C2 As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.C2, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(C2:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_C3 As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.C3, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(C3:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_C4 As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.C4, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(C4:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_C5 As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.C5, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(C5:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_C6 As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.C6, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(C6:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_C7plus As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.C7, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(C7:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_CO2 As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.CO2, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(CO2:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_N2 As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.N2, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            Me.CheckAndUpdateGasComposition(N2:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0))
        End Set
    End Property

    Public Property GasComp_H2S As String
        Get
            ' H2S is held as a mole fraction but shown multiplied by 1,000,000. A stored 0.000015
            ' displays as 15.
            Return Me.ConvertFromFieldToGuiUnitsString(1000000 * MyReservoirProperties.GasComposition.H2S, PhysicalQuantityList.ftOther, 1.0)
        End Get
        Set(value As String)
            ' The division happens after conversion, so the sum check and the stored value both
            ' see a mole fraction. Typing 15 stores 0.000015.
            Me.CheckAndUpdateGasComposition(H2S:=Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0) / 1000000)
        End Set
    End Property

    Public Property GasComp_SpecificGravity As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.GasComposition.SpecificGravity, PhysicalQuantityList.ftOther, 1)
        End Get
        Set(value As String)
            ' Specific gravity is written directly and does not pass through the composition
            ' check.
            MyReservoirProperties.GasComposition.SpecificGravity = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther, 1.0)
        End Set
    End Property

    Public Property GasComp_C1toC7FromEstimates As Boolean
        Get
            Return MyReservoirProperties.GasCompBasedOnCorrelation
        End Get
        Set(value As Boolean)
            Me.MyReservoirProperties.GasCompBasedOnCorrelation = value
        End Set
    End Property

    Public Property OilGravityAtSurface As String
        Get
            Return Me.ConvertFromFieldToGuiUnitsString(MyReservoirProperties.OilComposition.SpecificGravity, PhysicalQuantityList.ftOilDensity)
        End Get
        Set(value As String)
            Me.MyReservoirProperties.OilComposition.SpecificGravity = Me.ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOilDensity)
        End Set
    End Property

    ''' <summary>
    ''' Make sure that the gas composition is plausible as mole fractions, and if not don't update gas composition
    ''' </summary>
    Private Sub CheckAndUpdateGasComposition(Optional C1 As Double = Double.NaN, _
                                             Optional C2 As Double = Double.NaN, _
                                             Optional C3 As Double = Double.NaN, _
                                             Optional C4 As Double = Double.NaN, _
                                             Optional C5 As Double = Double.NaN, _
                                             Optional C6 As Double = Double.NaN, _
                                             Optional C7 As Double = Double.NaN, _
                                             Optional CO2 As Double = Double.NaN, _
                                             Optional N2 As Double = Double.NaN, _
                                             Optional H2S As Double = Double.NaN)
        With Me.MyReservoirProperties.GasComposition
            ' A NaN or negative argument falls back to the stored component. A setter that passes
            ' one component is therefore checked against the other nine stored values, and a
            ' negative entry is dropped without an error.
            If Double.IsNaN(C1) OrElse C1.IsNegative() Then C1 = .C1
            If Double.IsNaN(C2) OrElse C2.IsNegative() Then C2 = .C2
            If Double.IsNaN(C3) OrElse C3.IsNegative() Then C3 = .C3
            If Double.IsNaN(C4) OrElse C4.IsNegative() Then C4 = .C4
            If Double.IsNaN(C5) OrElse C5.IsNegative() Then C5 = .C5
            If Double.IsNaN(C6) OrElse C6.IsNegative() Then C6 = .C6
            If Double.IsNaN(C7) OrElse C7.IsNegative() Then C7 = .C7
            If Double.IsNaN(CO2) OrElse CO2.IsNegative() Then CO2 = .CO2
            If Double.IsNaN(N2) OrElse N2.IsNegative() Then N2 = .N2
            If Double.IsNaN(H2S) OrElse H2S.IsNegative() Then H2S = .H2S
    
            ' The total is checked before any field is written, so a rejected entry leaves the
            ' whole composition as it was instead of half-updated.
            If C1 + C2 + C3 + C4 + C5 + C6 + C7 + CO2 + N2 + H2S < 2.0 Then
                ' Only components that differ are reassigned, so a call from one grid cell
                ' normally writes just that one field.
                If Not C1 = .C1 Then .C1 = C1
                If Not C2 = .C2 Then .C2 = C2
                If Not C3 = .C3 Then .C3 = C3
                If Not C4 = .C4 Then .C4 = C4
                If Not C5 = .C5 Then .C5 = C5
                If Not C6 = .C6 Then .C6 = C6
                If Not C7 = .C7 Then .C7 = C7
                If Not CO2 = .CO2 Then .CO2 = CO2
                If Not N2 = .N2 Then .N2 = N2
                If Not H2S = .H2S Then .H2S = H2S
            Else
                Throw New FUTUREInvalidDataException("Gas composition cannot add up to more than 1.0. Values should be given in mole fractions, not percentages.")
            End If
        End With
    End Sub

End Class
