Partial Public Class TableEditWellSegmentForm
    Inherits TableEditFormUnbound
    Private m_ReadingRowDataFromEntity As Boolean = False
    Private m_WarningAboutWaterCutGiven As Boolean = False
    Private m_DeclineInitialOilRateText As String
    Private m_DeclineInitialGasRateText As String
    Private m_DeclineInitialWcText As String
    Private m_Decline_d_OilRateText As String
    Private m_Decline_d_OilCutText As String
    Private m_Decline_d_GasRateText As String
    Private m_DeclineInitialLiquidRateText As String
    Private m_DeclineInitialCgrText As String
    Private m_DeclineInitialWgrText As String
    Private m_GorTrendInitialText As String

    Private Const indepRateAndCutString As String = "From independent oil-rate and oil-cut declines"
    Private Const rateDeclineString As String = "Oil-rate decline with liquid trend"
    Private Const cutDeclineString As String = "Oil-cut decline with liquid trend"
    Private WithEvents DeclineOptionsButton As Button

    Public Sub New(ParentRun As Model)
        MyBase.New(ParentRun, "Wells Table")
        DeclineOptionsButton = New Button
        DeclineOptionsButton.AutoSize = True
        DeclineOptionsButton.Dock = System.Windows.Forms.DockStyle.Left
        DeclineOptionsButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        DeclineOptionsButton.Location = New System.Drawing.Point(100, 3)
        DeclineOptionsButton.Name = "DeclineOptionsButton"
        DeclineOptionsButton.Size = New System.Drawing.Size(150, 25)
        DeclineOptionsButton.TabIndex = 3
        DeclineOptionsButton.Text = "Decline Options..."
        DeclineOptionsButton.UseVisualStyleBackColor = True
        With TableLayoutPanel1
            .ColumnCount = 3
            .Controls.Remove(btnOK)
            .Controls.Remove(btnCancel)

            TableLayoutPanel1.Controls.Add(DeclineOptionsButton, 0, 0)
            TableLayoutPanel1.Controls.Add(btnOK, 1, 0)
            TableLayoutPanel1.Controls.Add(btnCancel, 2, 0)

        End With
    End Sub

    Protected Overrides Sub SetupTable()
        SetupReservoirComboBox()
        SetupParentNodeComboBox()
        DirectCast(DGVEditTable.Columns("Tubing Name"), DataGridViewTextBoxBrowseColumn).SetDatabaseAddressAndItemType(ParentModel.Database.Address, EvvezoBrowser.TypesToOpen.Pipelines)
        DirectCast(DGVEditTable.Columns("Name of Spectre"), DataGridViewTextBoxBrowseColumn).SetDatabaseAddressAndItemType(ParentModel.Database.Address, EvvezoBrowser.TypesToOpen.Spectres)
        SetupOtherComboBoxes()
    End Sub

    Private Sub SetActivityGroupColumnsAsReadOnly(rowToModify As DataGridViewRow)
        With rowToModify
            .Cells("Activity Group").ReadOnly = True
            .Cells("Activity Group Link").ReadOnly = True
            .Cells("Activity Group Lag").ReadOnly = True
        End With
    End Sub

    Protected Overrides Sub ReadRowDataFromEntity(xRow As DataGridViewRow, xEntity As EntityInScenario)
        m_ReadingRowDataFromEntity = True
        MyBase.ReadRowDataFromEntity(xRow, xEntity)
        With DirectCast(xEntity, WellProperties)

            xRow.Cells("Scenario").Value = .ParentScenario.ScenarioName
            xRow.Cells("Well Name").Value = .Well.Name
            xRow.Cells("Omit from Impact Report").Value = .Well.OmitFromImpactReport
            Dim iCategorisation As Categorisation
            For Each iCategorisation In ParentModel(GetType(Well))
                Dim FoundCat = .Well.GetCategory(iCategorisation)
                If Not FoundCat Is Nothing Then
                    xRow.Cells(iCategorisation.TextForTableEditColumn).Value = FoundCat.Name
                End If
            Next
            xRow.Cells("Reservoir").Value = .Well.ParentReservoir.Name
            xRow.Cells("Parent Node").Value = .Well.ParentNode.Name
            xRow.Cells("Well Count").Value = .WellCountContribution
            xRow.Cells("Stochastic Reserves").Value = .Well.InStochasticReserves
            xRow.Cells("Stochastic Rates").Value = .Well.InStochasticRates
            xRow.Cells("Well Uptime").Value = .UptimeFactor
            xRow.Cells("Date on stream").Value = .TerminationDate

            xRow.Cells("Cost").Value = .Cost / 1E+06
            xRow.Cells("Currency").Value = .Well.CurrencyUnit
            xRow.Cells("Cash-Flow").Value = .Well.CashFlowName
            If Not (.Well.ActivityGroup Is Nothing) Then
                xRow.Cells("Activity Group").Value = .Well.ActivityGroup.Name
            Else
                xRow.Cells("Activity Group").Value = ""
            End If
            If .CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd Then
                xRow.Cells("Activity Group Link").Value = "Link to Group End"
            Else
                xRow.Cells("Activity Group Link").Value = "Link to Group Start"
            End If
            xRow.Cells("Activity Group Lag").Value = .CompletionLag.ToString
            xRow.Cells("BHP Limit").Value = ConvertFromFieldToGuiUnitsString(.ManifoldPressureLimit, PhysicalQuantityList.ftPressure)
            xRow.Cells("Calculate THP").Value = DirectCast(xEntity, WellProperties).IsCalculatingPressures
            xRow.Cells("THP Limit").Value = ConvertFromFieldToGuiUnitsString(.ThpLimit, PhysicalQuantityList.ftPressure)
            If Not (DirectCast(xEntity, WellProperties).TopPipeline Is Nothing) Then
                xRow.Cells("Tubing Name").Value = RemoveDBNullsFromString(DirectCast(xEntity, WellProperties).TopPipeline.DatabaseLongName)
            End If
            xRow.Cells("Controllable Pressure Drop").Value = DirectCast(xEntity, WellProperties).TopChoke.ControllablePressureDrop
            xRow.Cells("Report Flow-Pressure Relation").Value = DirectCast(xEntity, WellProperties).Well.ReportFlowPressureRelationFlag

            If Double.IsNaN(.APIatZeroCumOil) Then
                xRow.Cells("Original oil density").Value = ""
            Else
                xRow.Cells("Original oil density").Value = ConvertFromFieldToGuiUnitsString(.APIatZeroCumOil, PhysicalQuantityList.ftOilDensity)
            End If
            If Double.IsNaN(.delAPI_delCumOil) Then
                xRow.Cells("dDensity_dCumOil").Value = ""
            Else
                xRow.Cells("dDensity_dCumOil").Value = ConvertFromFieldToGuiUnitsString(.delAPI_delCumOil, PhysicalQuantityList.ftDelOilDensityDelOil, 1000000.0#, 1000000.0#)
            End If

            Select Case DirectCast(xEntity, WellProperties).Well.ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftProduction
                    xRow.Cells("Oil at start").Value = ConvertFromFieldToGuiUnitsString(DirectCast(xEntity, WellProperties).Well.CumOilAtPredStart() / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)
                    xRow.Cells("Total Gas at start").Value = ConvertFromFieldToGuiUnitsString(DirectCast(xEntity, WellProperties).Well.CumTotalGasAtPredStart(), PhysicalQuantityList.ftGasCumulative, 1.0E-09, 1.0E-06)
                    xRow.Cells("Water at start").Value = ConvertFromFieldToGuiUnitsString(DirectCast(xEntity, WellProperties).Well.CumWaterAtPredStart() / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)

                Case Network.NetworkTypeList.ftGasInjection
                    xRow.Cells("Oil at start").Value = "0.0"
                    xRow.Cells("Total Gas at start").Value = ConvertFromFieldToGuiUnitsString(DirectCast(xEntity, WellProperties).Well.CumGasInjAtPredStart(), PhysicalQuantityList.ftGasCumulative, 1.0E-09, 1.0E-06)
                    xRow.Cells("Water at start").Value = "0.0"

                Case Network.NetworkTypeList.ftWaterInjection
                    xRow.Cells("Oil at start").Value = "0.0"
                    xRow.Cells("Total Gas at start").Value = "0.0"
                    xRow.Cells("Water at start").Value = ConvertFromFieldToGuiUnitsString(DirectCast(xEntity, WellProperties).Well.CumWaterInjAtPredStart() / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)
            End Select
            If DirectCast(xEntity, WellProperties).Well.ReadCumsAtPredStartFromHistFlag Then
                xRow.Cells("Read from Historical").Value = True
            Else
                xRow.Cells("Read from Historical").Value = False
            End If
            Select Case .Well.ProfileType
                Case Well.ProfileTypes.Simple
                    xRow.Cells("Profile Type").Value = "Simple"
                Case Well.ProfileTypes.Infill
                    xRow.Cells("Profile Type").Value = "Infill"
                Case Well.ProfileTypes.Increment
                    xRow.Cells("Profile Type").Value = "Incremental"
                Case Else
                    Debug.Assert(False)
            End Select
            Select Case .Well.IncrementRecipient
                Case Well.IncrementRecipients.Reservoir
                    xRow.Cells("Accelerate from / Increment to").Value = "Reservoir"
                Case Well.IncrementRecipients.NodeAllLowerWells
                    xRow.Cells("Accelerate from / Increment to").Value = "Node (all wells)"
                Case Well.IncrementRecipients.NodeDirectDescendentWells
                    xRow.Cells("Accelerate from / Increment to").Value = "Node (direct descendent wells)"
                Case Well.IncrementRecipients.NodeAllLowerWellsWithSameReservoir
                    xRow.Cells("Accelerate from / Increment to").Value = "Node (all wells) With Same Reservoir"
                Case Well.IncrementRecipients.NodeDirectDescendentWellsWithSameReservoir
                    xRow.Cells("Accelerate from / Increment to").Value = "Node (direct descendent wells) With Same Reservoir"
                Case Well.IncrementRecipients.IndividualWell
                    xRow.Cells("Accelerate from / Increment to").Value = "Individual well"
                    If Not (.Well.SingleWellForIncAcc Is Nothing) Then
                        xRow.Cells("Name of Single Well for Acc./Incr.").Value = .Well.SingleWellForIncAcc.Name
                    End If
                Case Else
                    Debug.Assert(False)
            End Select
            If .PrimaryControlIsProdModelRates Then
                xRow.Cells("Primary Control").Value = "Rates"
            Else
                xRow.Cells("PrImary Control").Value = "Pressures"
            End If
            Select Case .ProductionModel.Table.IndexVariable
                Case TableIndexVariables.ftOil
                    xRow.Cells("Table Look-up By").Value = "Cumulative Oil"
                    xRow.Cells("Table Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
                    xRow.Cells("Historical Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
                Case TableIndexVariables.ftProdGas
                    xRow.Cells("Table Look-up By").Value = "Cumulative Prod Gas "
                    xRow.Cells("Table Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 0.000001)
                    xRow.Cells("Historical Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 0.000001)
                Case TableIndexVariables.ftInjectionGas
                    xRow.Cells("Table Look-up By").Value = "Cumulative Inj Gas"
                    xRow.Cells("Table Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 0.000001)
                    xRow.Cells("Historical Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 0.000001)
                Case TableIndexVariables.ftInjectionWater
                    xRow.Cells("Table Look-up By").Value = "Cumulative Inj Water"
                    xRow.Cells("Table Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
                    xRow.Cells("Historical Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
                Case TableIndexVariables.ftOperatingDays
                    xRow.Cells("Table Look-up By").Value = "Operating Days"
                    xRow.Cells("Table Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinTableCumulative, PhysicalQuantityList.ftOther)
                    xRow.Cells("Historical Cumulative Value").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.TableFromProfile.JoinHistoricalCumulative, PhysicalQuantityList.ftOther)
                Case Else
                    Debug.Assert(False)
            End Select
            xRow.Cells("Join of Table to History").Value = GetEnumDescription(Of TableFromDbProfile.TableJoinOptions)(.ProductionModel.TableFromProfile.JoinOption)
            Select Case .ProductionModel.DeclineFitOption
                Case ProductionModel.DeclineFitOptions.AutoFitHistoricalData
                    xRow.Cells("Decline Fit Method").Value = "Autofit to historical data"
                Case ProductionModel.DeclineFitOptions.AutoFitWellTestData
                    xRow.Cells("Decline Fit Method").Value = "Autofit to welltest data"
                Case Else
                    xRow.Cells("Decline Fit Method").Value = "Manually fit"
            End Select
            Select Case .ProductionModel.ProductionModelType
                Case ProductionModel.ProductionModelTypes.ConstantPI
                    xRow.Cells("Production Model").Value = "Constant II"
                Case ProductionModel.ProductionModelTypes.Reservoir
                    xRow.Cells("Production Model").Value = "Share of Reservoir Model"
                    xRow.Cells("Share of Production").Value = ConvertFromFieldToGuiUnitsString(.ShareOfReservoirProductionUserSpecified, PhysicalQuantityList.ftOther)
                Case ProductionModel.ProductionModelTypes.Table
                    xRow.Cells("Production Model").Value = "Well Table"
                    xRow.Cells("Adjustable Table").Value = .ProductionModel.TableIsAdjustable
                    xRow.Cells("Number of Points").Value = .ProductionModel.AdjTable.NumberOfAdjustablePoints
                    If Not .ProductionModel.TableIsAdjustable AndAlso Not .ProductionModel.TableFromProfile.Run Is Nothing Then
                        xRow.Cells("Name of Spectre").Value = .ProductionModel.TableFromProfile.Run.LongName
                        FillComboBoxCellWithSingleValue(xRow.Cells("Name of Entity"), .ProductionModel.TableFromProfile.EntityName)
                    End If
                Case Else
                    If .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
                        xRow.Cells("Production Model").Value = "Gas Decline"
                    End If
                    If .ProductionModel.UsingGasDecline Then
                        xRow.Cells("Type of Gas Calculation").Value = "Gas-rate decline"
                        Dim GasDecline = .ProductionModel.GasDeclineModel
                        Select Case GasDecline.Equation
                            Case DeclineModel.DeclineEquation.ftExponential
                                xRow.Cells("Gas-rate Decline Curve Type").Value = "Exponential"
                            Case DeclineModel.DeclineEquation.ftHyperbolic
                                xRow.Cells("Gas-rate Decline Curve Type").Value = "Hyperbolic"
                                xRow.Cells("Gas-rate b").Value = GasDecline.bh
                            Case DeclineModel.DeclineEquation.ftHarmonic
                                xRow.Cells("Gas-rate Decline Curve Type").Value = "Harmonic"
                            Case Else
                                xRow.Cells("Gas-rate Decline Curve Type").Value = "C-curve"
                                xRow.Cells("Gas-rate a").Value = GasDecline.ac
                                xRow.Cells("Gas-rate b").Value = GasDecline.bc
                        End Select

                        GasDecline.MoveToPointOnCurves_CumHC(GasDecline.CumHydrocarbonForInputOfDeclineRate)
                        xRow.Cells("Gas-rate Gas Ultimate Recovery").Value = ConvertFromFieldToGuiUnitsString(GasDecline.TechnicalUR, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 0.000001)
                        xRow.Cells(m_Decline_d_GasRateText).Value = ConvertFromFieldToGuiUnitsString(GasDecline.d_Nominal_PerOperatingYear, PhysicalQuantityList.ftOther)
                        If GasDecline.UsePlateau Then
                            xRow.Cells("Cum. Gas at Decline Plateau Start").Value = ConvertFromFieldToGuiUnitsString(GasDecline.CumHydrocarbonAtPlateauStart, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 0.000001)
                        Else
                            xRow.Cells("Cum. Gas at Decline Plateau Start").Value = ""
                        End If
                        xRow.Cells("Cum. Gas at Decline Plateau End").Value = ConvertFromFieldToGuiUnitsString(GasDecline.CumHydrocarbonAtPlateauEnd, PhysicalQuantityList.ftGasCumulative, 1.0E-09, 0.000001)
                        GasDecline.MoveToPointOnCurves_CumHC(GasDecline.CumHydrocarbonForInputOfRate)
                        xRow.Cells(m_DeclineInitialGasRateText).Value = ConvertFromFieldToGuiUnitsString(GasDecline.HydrocarbonRate, PhysicalQuantityList.ftGasRate, 0.001, 1.0#)
                        Select Case GasDecline.PredictionStartOption
                            Case ParameterSpecification.HonorLastPriorHistorical
                                xRow.Cells("Gas-rate Start Option").Value = "Honor last prior historical"
                            Case ParameterSpecification.HonorLastPriorWellTest
                                xRow.Cells("Gas-rate Start Option").Value = "Honor last prior well-test"
                            Case Else
                                xRow.Cells("Gas-rate Start Option").Value = "User specified"
                        End Select
                        If .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
                            Select Case GasDecline.Item(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                                Case ParameterSpecification.HonorLastPriorHistorical
                                    xRow.Cells("CGR/WGR Start Option").Value = "Honor last prior historical"
                                Case ParameterSpecification.HonorLastPriorWellTest
                                    xRow.Cells("CGR/WGR Start Option").Value = "Honor last prior well-test"
                                Case Else
                                    xRow.Cells("CGR/WGR Start Option").Value = "User specified"
                            End Select
                            xRow.Cells(m_DeclineInitialCgrText).Value = ConvertFromFieldToGuiUnitsString(GasDecline.Cgr_AtChosenStart * 1000.0#, PhysicalQuantityList.ftCGR)
                            xRow.Cells("Terminal CGR").Value = ConvertFromFieldToGuiUnitsString(GasDecline.Cgr_Terminal * 1000.0#, PhysicalQuantityList.ftCGR)
                            xRow.Cells(m_DeclineInitialWgrText).Value = ConvertFromFieldToGuiUnitsString(GasDecline.Wgr_AtChosenStart * 1000.0#, PhysicalQuantityList.ftCGR)
                            xRow.Cells("Terminal WGR").Value = ConvertFromFieldToGuiUnitsString(GasDecline.Wgr_Terminal * 1000.0#, PhysicalQuantityList.ftCGR)
                        End If
                    ElseIf .ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.FglrTrend Then
                        xRow.Cells("Type of Gas Calculation").Value = "FGLR trend"
                        xRow.Cells("Initial free-gas / liquid ratio").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.FGLRmodel.InitialFGLR, PhysicalQuantityList.ftGOR)
                        xRow.Cells("Equilibrium free-gas / liquid ratio").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.FGLRmodel.EquilibriumFGLR, PhysicalQuantityList.ftGOR)
                        xRow.Cells("Gas breakthrough").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.FGLRmodel.GasBreakThroughHalfLife, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
                    ElseIf .ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.GorTrend Then
                        xRow.Cells("Type of Gas Calculation").Value = "GOR trend"
                        Select Case .ProductionModel.OilWaterDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                            Case ParameterSpecification.HonorLastPriorHistorical
                                xRow.Cells("GOR Start Option").Value = "Honor last prior historical"
                            Case ParameterSpecification.HonorLastPriorWellTest
                                xRow.Cells("GOR Start Option").Value = "Honor last prior well-test"
                            Case Else
                                xRow.Cells("GOR Start Option").Value = "User specified"
                        End Select
                        xRow.Cells(m_GorTrendInitialText).Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.OilWaterDeclineModel.Gor_AtChosenStart, PhysicalQuantityList.ftGOR)
                        xRow.Cells("Terminal GOR").Value = ConvertFromFieldToGuiUnitsString(.ProductionModel.OilWaterDeclineModel.Gor_Terminal, PhysicalQuantityList.ftGOR)
                    Else
                        Throw New ApplicationException("Unexpected gas option with decline. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
                    End If
                    If .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then
                        xRow.Cells("Production Model").Value = "Oil/gas/water Decline"
                    End If
            End Select
            With .ProductionModel.OilWaterDeclineModel
                If .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines Then
                    xRow.Cells("Decline Liquid Calculation").Value = indepRateAndCutString
                ElseIf .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend Then
                    xRow.Cells("Decline Liquid Calculation").Value = rateDeclineString
                Else
                    xRow.Cells("Decline Liquid Calculation").Value = cutDeclineString
                End If
                Select Case .RateModel.Equation
                    Case DeclineModel.DeclineEquation.ftExponential
                        xRow.Cells("Oil-rate Decline Curve Type").Value = "Exponential"
                    Case DeclineModel.DeclineEquation.ftHyperbolic
                        xRow.Cells("Oil-rate Decline Curve Type").Value = "Hyperbolic"
                        xRow.Cells("Oil-rate b").Value = .RateModel.bh
                    Case DeclineModel.DeclineEquation.ftHarmonic
                        xRow.Cells("Oil-rate Decline Curve Type").Value = "Harmonic"
                    Case Else
                        xRow.Cells("Oil-rate Decline Curve Type").Value = "C-curve"
                        xRow.Cells("Oil-rate a").Value = .RateModel.ac
                        xRow.Cells("Oil-rate b").Value = .RateModel.bc
                End Select

                .RateModel.MoveToPointOnCurves_CumHC(.RateModel.CumHydrocarbonForInputOfDeclineRate)
                xRow.Cells("Oil-rate Oil Ultimate Recovery").Value = ConvertFromFieldToGuiUnitsString(.RateModel.TechnicalUR / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)
                xRow.Cells(m_Decline_d_OilRateText).Value = ConvertFromFieldToGuiUnitsString(.RateModel.d_Nominal_PerOperatingYear, PhysicalQuantityList.ftOther)
                If .RateModel.UsePlateau Then
                    xRow.Cells("Cum. Oil at Rate Decline Plateau Start").Value = ConvertFromFieldToGuiUnitsString(.RateModel.CumHydrocarbonAtPlateauStart / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)
                Else
                    xRow.Cells("Cum. Oil at Rate Decline Plateau Start").Value = ""
                End If
                xRow.Cells("Cum. Oil at Rate Decline Plateau End").Value = ConvertFromFieldToGuiUnitsString(.RateModel.CumHydrocarbonAtPlateauEnd / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)
                .RateModel.MoveToPointOnCurves_CumHC(.RateModel.CumHydrocarbonForInputOfRate)
                xRow.Cells(m_DeclineInitialOilRateText).Value = ConvertFromFieldToGuiUnitsString(.HydrocarbonRate, PhysicalQuantityList.ftLiquidRate)
                Select Case .RateModel.PredictionStartOption
                    Case ParameterSpecification.HonorLastPriorHistorical
                        xRow.Cells("Oil-rate Start Option").Value = "Honor last prior historical"
                    Case ParameterSpecification.HonorLastPriorWellTest
                        xRow.Cells("Oil-rate Start Option").Value = "Honor last prior well-test"
                    Case Else
                        xRow.Cells("Oil-rate Start Option").Value = "User specified"
                End Select
                Select Case .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                    Case ParameterSpecification.HonorLastPriorHistorical
                        xRow.Cells("Liquid-rate Start Option").Value = "Honor last prior historical"
                    Case ParameterSpecification.HonorLastPriorWellTest
                        xRow.Cells("Liquid-rate Start Option").Value = "Honor last prior well-test"
                    Case Else
                        xRow.Cells("Liquid-rate Start Option").Value = "User specified"
                End Select

                xRow.Cells(m_DeclineInitialLiquidRateText).Value = ConvertFromFieldToGuiUnitsString(.LiquidRate_AtChosenStart, PhysicalQuantityList.ftLiquidRate)
                xRow.Cells("Terminal Liquid-rate").Value = ConvertFromFieldToGuiUnitsString(.LiquidRate_Terminal, PhysicalQuantityList.ftLiquidRate)

                With .CutModel
                    Select Case .Equation
                        Case DeclineModel.DeclineEquation.ftExponential
                            xRow.Cells("Oil-cut Decline Curve Type").Value = "Exponential"
                        Case DeclineModel.DeclineEquation.ftHyperbolic
                            xRow.Cells("Oil-cut Decline Curve Type").Value = "Hyperbolic"
                            xRow.Cells("Oil-cut b").Value = .bh
                        Case DeclineModel.DeclineEquation.ftHarmonic
                            xRow.Cells("Oil-cut Decline Curve Type").Value = "Harmonic"
                        Case Else
                            xRow.Cells("Oil-cut Decline Curve Type").Value = "C-curve"
                            xRow.Cells("Oil-cut a").Value = .ac
                            xRow.Cells("Oil-cut b").Value = .bc
                    End Select

                    .MoveToPointOnCurves_CumHC(.CumHydrocarbonForInputOfDeclineRate)
                    xRow.Cells("Oil-cut Oil Ultimate Recovery").Value = ConvertFromFieldToGuiUnitsString(.TechnicalUR / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)
                    xRow.Cells(m_Decline_d_OilCutText).Value = ConvertFromFieldToGuiUnitsString(.d_Nominal * 1000000.0#, PhysicalQuantityList.ftInverseLiquid)
                    If .UsePlateau Then
                        xRow.Cells("Cum. Oil at Cut Decline Plateau Start").Value = ConvertFromFieldToGuiUnitsString(.CumHydrocarbonAtPlateauStart / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)
                    Else
                        xRow.Cells("Cum. Oil at Cut Decline Plateau Start").Value = ""
                    End If
                    xRow.Cells("Cum. Oil at Cut Decline Plateau End").Value = ConvertFromFieldToGuiUnitsString(.CumHydrocarbonAtPlateauEnd / 1000000.0#, PhysicalQuantityList.ftLiquidCumulative)
                    .MoveToPointOnCurves_CumHC(.CumHydrocarbonForInputOfRate)
                    xRow.Cells(m_DeclineInitialWcText).Value = 1.0 - .HydrocarbonCut
                    Select Case .PredictionStartOption
                        Case ParameterSpecification.HonorLastPriorHistorical
                            xRow.Cells("Water-cut Start Option").Value = "Honor last prior historical"
                        Case ParameterSpecification.HonorLastPriorWellTest
                            xRow.Cells("Water-cut Start Option").Value = "Honor last prior well-test"
                        Case Else
                            xRow.Cells("Water-cut Start Option").Value = "User specified"
                    End Select
                End With
            End With
            xRow.Cells("Honor Table Shut-In Periods").Value = .ProductionModel.TableFromProfile.HonourShutInPeriods
            xRow.Cells("Rates Multiplier").Value = .RateMultiplier
            xRow.Cells("Reserves Multiplier").Value = .ReservesMultiplier
            xRow.Cells("Value Multiplier").Value = .ValueMultiplier

            xRow.Cells(UdfOilWeightColumnName).Value = ConvertFromFieldToGuiUnitsString(.UdfOilWeight, ParentModel.UdfLiquidWeightPhysicalQuantity)
            xRow.Cells(UdfWaterWeightColumnName).Value = ConvertFromFieldToGuiUnitsString(.UdfWaterWeight, ParentModel.UdfLiquidWeightPhysicalQuantity)
            xRow.Cells(UdfProducedGasWeightColumnName).Value = ConvertFromFieldToGuiUnitsString(.UdfProdGasWeight, ParentModel.UdfGasWeightPhysicalQuantity, ParentModel.UdfGasWeightFieldToMetricConversionMultiplier)
            xRow.Cells(UdfLiftGasWeightColumnName).Value = ConvertFromFieldToGuiUnitsString(.UdfLiftGasWeight, ParentModel.UdfGasWeightPhysicalQuantity, ParentModel.UdfGasWeightFieldToMetricConversionMultiplier)

            xRow.Cells("Max Oil Rate").Value = ConvertFromFieldToGuiUnitsString(.OilConstraint, PhysicalQuantityList.ftLiquidRate)
            xRow.Cells("Max Water Rate").Value = ConvertFromFieldToGuiUnitsString(.WaterConstraint, PhysicalQuantityList.ftLiquidRate)
            xRow.Cells("Max Liquid Rate").Value = ConvertFromFieldToGuiUnitsString(.LiquidConstraint, PhysicalQuantityList.ftLiquidRate)

            xRow.Cells("Max Total Gas Rate").Value = ConvertFromFieldToGuiUnitsString(.TotalGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1.0#)
            xRow.Cells("Max LiftGas Rate").Value = ConvertFromFieldToGuiUnitsString(.LiftGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1.0#)
            xRow.Cells("Max Produced Gas Rate").Value = ConvertFromFieldToGuiUnitsString(.ProdGasConstraint, PhysicalQuantityList.ftGasRate, 0.001, 1.0#)
            xRow.Cells("GasLift target Gas:Liquid ratio").Value = ConvertFromFieldToGuiUnitsString(.TGLRConstraint, PhysicalQuantityList.ftGOR)
            xRow.Cells("TGLR only below Max LiftGas").Value = .TGLRonlyBelowMaxLiftGas

            With DirectCast(xEntity, WellProperties).TopChoke
                xRow.Cells("Abandonment Oil Rate").Value = ConvertFromFieldToGuiUnitsString(.AbandonmentOilRate, PhysicalQuantityList.ftLiquidRate)
                xRow.Cells("Abandonment Gas Rate").Value = ConvertFromFieldToGuiUnitsString(.AbandonmentGasRate, PhysicalQuantityList.ftGasRate, 0.001, 1.0#)
                xRow.Cells("Abandonment Water-cut").Value = .AbandonmentWaterCut
                xRow.Cells("Abandonment GOR").Value = ConvertFromFieldToGuiUnitsString(.AbandonmentPGOR, PhysicalQuantityList.ftGOR)
            End With

            xRow.Cells("Power used base load").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedConstant, PhysicalQuantityList.ftOther)
            xRow.Cells("Power used for Oil").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.Oil, PhysicalQuantityList.ftInverseLiquid)
            xRow.Cells("Power used for Water").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.Water, PhysicalQuantityList.ftInverseLiquid)
            xRow.Cells("Power used for Total Gas").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.TotalGas, PhysicalQuantityList.ftInverseGas)
            xRow.Cells("Power used for Lift Gas").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.LiftGas, PhysicalQuantityList.ftInverseGas)
            xRow.Cells("Power used for Injection Water").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.InjectionWater, PhysicalQuantityList.ftInverseLiquid)
            xRow.Cells("Power used for Injection Gas").Value = ConvertFromFieldToGuiUnitsString(.PowerUsedPerFluid.InjectionGas, PhysicalQuantityList.ftInverseGas)
            If .Well.Project Is Nothing Then
                xRow.Cells("Project").Value = " "

            Else
                xRow.Cells("Project").Value = .Well.Project.Name
            End If
            If ParentModel.ShowProjectGroupOverridingControlsToUser Then
                If .Well.ProjectGroupOverriding Is Nothing Then
                    xRow.Cells("Project Group Overriding").Value = " "

                Else
                    xRow.Cells("Project Group Overriding").Value = .Well.ProjectGroupOverriding.Name
                End If
            End If


            With xRow.Cells("Reservoir-Well Datum Shift Option")
                Select Case DirectCast(xEntity, WellProperties).ResWellDatumShiftOption
                    Case ParameterSpecification.HonorLastPriorHistorical
                        .Value = "Honor last prior historical"
                    Case ParameterSpecification.HonorLastPriorWellTest
                        .Value = "Honor last prior well-test"
                    Case Else
                        .Value = "User specified"
                End Select
            End With
            xRow.Cells("Reservoir-Well Datum Shift").Value = ConvertFromFieldToGuiUnitsString(.ReservoirWellDatumShift, PhysicalQuantityList.ftPressure)

            If .InflowEquation = WellProperties.InflowEquationTypes.Linear Then
                xRow.Cells("Inflow Equation").Value = "Linear/Vogel"
            Else
                xRow.Cells("Inflow Equation").Value = "GasPseudoPressure"
            End If

            Select Case .LocalReservoirPressureOption
                Case WellProperties.LocalReservoirPressureOptions.FromReservoir
                    xRow.Cells("Local Reservoir Pressure Option").Value = "From Reservoir"
                Case WellProperties.LocalReservoirPressureOptions.FromWellTableBhp
                    xRow.Cells("Local Reservoir Pressure Option").Value = "From Well Table BHP"
                Case WellProperties.LocalReservoirPressureOptions.FromWellTableThp
                    xRow.Cells("Local Reservoir Pressure Option").Value = "From Well Table THP"
                Case Else
                    Throw New ApplicationException("Unexpected Local Reservoir Pressure option. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
            End Select

            If .InitialLiquidPI < (1.0E+20) Then
                If .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Or .Well.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                    xRow.Cells("Productivity Index").Value = ConvertFromFieldToGuiUnitsString(.InitialLiquidPI, PhysicalQuantityList.ftGasProdIndex)
                Else
                    xRow.Cells("Productivity Index").Value = ConvertFromFieldToGuiUnitsString(.InitialLiquidPI, PhysicalQuantityList.ftLiquidProdIndex)
                End If
            Else
                xRow.Cells("Productivity Index").Value = ""
            End If
            xRow.Cells("Pseudo-pressure A").Value = ConvertFromFieldToGuiUnitsString(.GPP_A, PhysicalQuantityList.ftGpp_A)
            xRow.Cells("Pseudo-pressure F").Value = ConvertFromFieldToGuiUnitsString(.GPP_F, PhysicalQuantityList.ftGpp_F)
            If .Status = NodeStates.Disabled Then
                xRow.Cells("Enabled").Value = False
            Else
                xRow.Cells("Enabled").Value = True
            End If
        End With

        Dim RowIndex As Integer = xRow.Index
        WellEnabledChanged(RowIndex)
        ReadFromHistoricalChanged(RowIndex)
        RunNameChanged(RowIndex)
        SetEnablingForProductionModel(RowIndex)
        SetEnablingForActivityGroupAndProductionDate(RowIndex)

        Dim xWell As Well = DirectCast(xEntity, WellProperties).Well
        Select Case xWell.ApprovalStatus
            Case EntityInModel.ApprovalStates.Submitted
                DGVEditTable.DisableRow(xRow.Index, , DGVEditTable.SubmittedCellStyle)
            Case EntityInModel.ApprovalStates.Approved
                DGVEditTable.DisableRow(xRow.Index, , DGVEditTable.ApprovedCellStyle)
            Case EntityInModel.ApprovalStates.Endorsed
                DGVEditTable.DisableRow(xRow.Index, , DGVEditTable.EndorsedCellStyle)
        End Select

        m_ReadingRowDataFromEntity = False
    End Sub

    Private ReadOnly Property UdfOilWeightColumnName As String
        Get
            Return ParentModel.UdfName & " Oil Weight"
        End Get
    End Property

    Private ReadOnly Property UdfWaterWeightColumnName As String
        Get
            Return ParentModel.UdfName & " Water Weight"
        End Get
    End Property

    Private ReadOnly Property UdfProducedGasWeightColumnName As String
        Get
            Return ParentModel.UdfName & " ProducedGas Weight"
        End Get
    End Property

    Private ReadOnly Property UdfLiftGasWeightColumnName As String
        Get
            Return ParentModel.UdfName & " LiftGas Weight"
        End Get
    End Property

    Protected Overrides Sub CreateTableSpecificColumns()
        Dim CurrentGroup As String

        CurrentGroup = "Frozen"
        AddColumn("Scenario", ColumnTypes.Text, CurrentGroup, "", True)
        AddColumn("Well Name", ColumnTypes.Text, CurrentGroup, "")

        CurrentGroup = "Basic Data"
        AddColumn("Enabled", ColumnTypes.Check, CurrentGroup, "")
        AddColumn("Omit from Impact Report", ColumnTypes.Check, CurrentGroup, "")
        Dim iCategorisation As Categorisation
        For Each iCategorisation In ParentModel(GetType(Well))
            AddColumn(iCategorisation.TextForTableEditColumn, ColumnTypes.ComboBox, CurrentGroup, "")
        Next
        AddColumn("Reservoir", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Parent Node", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Well Uptime", ColumnTypes.Fraction, CurrentGroup, "")

        CurrentGroup = "Profile Type"
        AddColumn("Profile Type", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Accelerate from / Increment to", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Name of Single Well for Acc./Incr.", ColumnTypes.ComboBox, CurrentGroup, "")

        CurrentGroup = "Production Model"
        AddColumn("Production Model", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Decline Fit Method", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Primary Control", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Stochastic Reserves", ColumnTypes.Check, CurrentGroup, "")
        AddColumn("Stochastic Rates", ColumnTypes.Check, CurrentGroup, "")

        CurrentGroup = "Cumulatives"
        AddColumn("Read from Historical", ColumnTypes.Check, CurrentGroup, "")
        AddColumn("Oil at start", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume)
        AddColumn("Total Gas at start", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasVolume)
        AddColumn("Water at start", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume)

        CurrentGroup = "Start-up"
        AddColumn("Date on stream", ColumnTypes.asDate, CurrentGroup, "")
        AddColumn("Cost", ColumnTypes.Number, CurrentGroup, "MM")
        AddColumn("Currency", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Cash-Flow", ColumnTypes.ComboBox, CurrentGroup, "")

        AddColumn("Activity Group", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Activity Group Link", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Activity Group Lag", ColumnTypes.Number, CurrentGroup, "")

        CurrentGroup = "Multipliers"
        AddColumn("Rates Multiplier", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Reserves Multiplier", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Value Multiplier", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Well Count", ColumnTypes.Number, CurrentGroup, "")

        CurrentGroup = "Project"
        If ParentModel.Projects.Count > 0 Then
            AddColumn("Project", ColumnTypes.ComboBox, CurrentGroup, "")
        Else
            AddColumn("Project", ColumnTypes.ComboBox, CurrentGroup, "", True)
            DGVEditTable.Columns("Project").ToolTipText = "No projects defined."
        End If

        If ParentModel.ShowProjectGroupOverridingControlsToUser Then
            AddColumn("Project Group Overriding", ColumnTypes.ComboBox, CurrentGroup, "")
        End If

        CurrentGroup = "Constraints"
        AddColumn("Max Oil Rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqRate)
        AddColumn("Max Water Rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqRate)
        AddColumn("Max Liquid Rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqRate)

        AddColumn("Max Total Gas Rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasRate_k)
        AddColumn("Max LiftGas Rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasRate_k)
        AddColumn("Max Produced Gas Rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasRate_k)

        AddColumn("GasLift target Gas:Liquid ratio", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasToLiqRatio)
        AddColumn("TGLR only below Max LiftGas", ColumnTypes.Check, CurrentGroup, "")

        CurrentGroup = "User-defined"

        AddColumn(UdfOilWeightColumnName, ColumnTypes.Number, CurrentGroup, ParentModel.UdfLiquidWeightUnitsString)
        AddColumn(UdfWaterWeightColumnName, ColumnTypes.Number, CurrentGroup, ParentModel.UdfLiquidWeightUnitsString)
        AddColumn(UdfProducedGasWeightColumnName, ColumnTypes.Number, CurrentGroup, ParentModel.UdfGasWeightUnitsString)
        AddColumn(UdfLiftGasWeightColumnName, ColumnTypes.Number, CurrentGroup, ParentModel.UdfGasWeightUnitsString)

        CurrentGroup = "Power"

        AddColumn("Power used base load", ColumnTypes.Number, CurrentGroup, m_UnitLabel.PowerRate)

        AddColumn("Power used for Oil", ColumnTypes.Number, CurrentGroup, m_UnitLabel.PowerPerLiquidRate)
        AddColumn("Power used for Water", ColumnTypes.Number, CurrentGroup, m_UnitLabel.PowerPerLiquidRate)
        AddColumn("Power used for Total Gas", ColumnTypes.Number, CurrentGroup, m_UnitLabel.PowerPerGasRate)

        AddColumn("Power used for Lift Gas", ColumnTypes.Number, CurrentGroup, m_UnitLabel.PowerPerGasRate)
        AddColumn("Power used for Injection Water", ColumnTypes.Number, CurrentGroup, m_UnitLabel.PowerPerLiquidRate)
        AddColumn("Power used for Injection Gas", ColumnTypes.Number, CurrentGroup, m_UnitLabel.PowerPerGasRate)

        CurrentGroup = "Abandonment"
        AddColumn("Abandonment Oil Rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqRate)
        AddColumn("Abandonment Gas Rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasRate_k)
        AddColumn("Abandonment Water-cut", ColumnTypes.Fraction, CurrentGroup, "")
        AddColumn("Abandonment GOR", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasToLiqRatio)
        CurrentGroup = "Pressures"
        AddColumn("Local Reservoir Pressure Option", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Reservoir-Well Datum Shift Option", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Reservoir-Well Datum Shift", ColumnTypes.Number, CurrentGroup, m_UnitLabel.Pressure)
        AddColumn("Inflow Equation", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Productivity Index", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiquidProductivityIndex)
        AddColumn("Pseudo-pressure A", ColumnTypes.Number, CurrentGroup, m_UnitLabel.Gpp_A_Factor)
        AddColumn("Pseudo-pressure F", ColumnTypes.Number, CurrentGroup, m_UnitLabel.Gpp_F_Factor)
        AddColumn("Calculate THP", ColumnTypes.Check, CurrentGroup, "")
        AddColumn("Report Flow-Pressure Relation", ColumnTypes.Check, CurrentGroup, "")
        AddColumn("BHP Limit", ColumnTypes.Number, CurrentGroup, m_UnitLabel.PressureAbs)
        AddColumn("THP Limit", ColumnTypes.Text, CurrentGroup, m_UnitLabel.PressureAbs)
        AddColumn("Tubing Name", ColumnTypes.BrowseDB, CurrentGroup, "")
        AddColumn("Controllable Pressure Drop", ColumnTypes.Check, CurrentGroup, "")
        CurrentGroup = "Oil Density"
        AddColumn("Original oil density", ColumnTypes.Number, CurrentGroup, m_UnitLabel.OilDensity)
        AddColumn("dDensity_dCumOil", ColumnTypes.Number, CurrentGroup, m_UnitLabel.OilDensity & " / " & m_UnitLabel.LiqVolume)
        CurrentGroup = "Reservoir Model"
        AddColumn("Share of Production", ColumnTypes.Fraction, CurrentGroup, "")
        CurrentGroup = "Table Data"
        AddColumn("Adjustable Table", ColumnTypes.Check, CurrentGroup, "")
        AddColumn("Number of Points", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Name of Spectre", ColumnTypes.BrowseDB, CurrentGroup, "")
        AddColumn("Name of Entity", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Table Look-up By", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Join of Table to History", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Table Cumulative Value", ColumnTypes.Text, CurrentGroup, "")
        AddColumn("Historical Cumulative Value", ColumnTypes.Text, CurrentGroup, "")
        AddColumn("Honor Table Shut-In Periods", ColumnTypes.Check, CurrentGroup, "")

        CurrentGroup = "Oil/gas/water Decline"
        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
            m_DeclineInitialWcText = "Value of Water-cut on Plateau"
            m_DeclineInitialLiquidRateText = "Value of Liquid-rate on Plateau"
            m_Decline_d_OilCutText = "Oil-cut nominal decline, d, at Plateau End"
            m_Decline_d_OilRateText = "Oil-rate nominal decline, d, at Plateau End"
            m_Decline_d_GasRateText = "Gas-rate nominal decline, d, at Plateau End"
        Else
            m_DeclineInitialWcText = "Value of Water-cut at Start"
            m_DeclineInitialLiquidRateText = "Value of Liquid-rate at Start"
            m_Decline_d_OilCutText = "Oil-cut nominal decline, d, at Start"
            m_Decline_d_OilRateText = "Oil-rate nominal decline, d, at Start"
            m_Decline_d_GasRateText = "Gas-rate nominal decline, d, at Start"
        End If
        AddColumn("Decline Liquid Calculation", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Oil-cut Decline Curve Type", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Oil-cut Oil Ultimate Recovery", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume, ParentModel.UserInputsDeclineRateNotUR)
        AddColumn(m_Decline_d_OilCutText, ColumnTypes.Number, CurrentGroup, m_UnitLabel.per_MM_LiqVol, Not ParentModel.UserInputsDeclineRateNotUR)
        AddColumn("Cum. Oil at Cut Decline Plateau Start", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume)
        AddColumn("Cum. Oil at Cut Decline Plateau End", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume)
        AddColumn("Oil-cut a", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Oil-cut b", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Water-cut Start Option", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn(m_DeclineInitialWcText, ColumnTypes.Number, CurrentGroup, "Fraction")

        AddColumn("Liquid-rate Start Option", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn(m_DeclineInitialLiquidRateText, ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqRate)
        AddColumn("Terminal Liquid-rate", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqRate)

        AddColumn("Oil-rate Decline Curve Type", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Oil-rate Oil Ultimate Recovery", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume, ParentModel.UserInputsDeclineRateNotUR)
        AddColumn(m_Decline_d_OilRateText, ColumnTypes.Number, CurrentGroup, "per operating year", Not ParentModel.UserInputsDeclineRateNotUR)
        AddColumn("Cum. Oil at Rate Decline Plateau Start", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume)
        AddColumn("Cum. Oil at Rate Decline Plateau End", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume)
        AddColumn("Oil-rate a", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Oil-rate b", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Oil-rate Start Option", ColumnTypes.ComboBox, CurrentGroup, "")
        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
            m_DeclineInitialOilRateText = "Value of Oil-rate on Plateau"
        Else
            m_DeclineInitialOilRateText = "Value of Oil-rate at Start"
        End If
        AddColumn(m_DeclineInitialOilRateText, ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqRate)

        CurrentGroup = "Gas Decline"
        AddColumn("Type of Gas Calculation", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn("Initial free-gas / liquid ratio", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasToLiqRatio)
        AddColumn("Equilibrium free-gas / liquid ratio", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasToLiqRatio)
        AddColumn("Gas breakthrough", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqVolume)
        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
            m_DeclineInitialGasRateText = "Value of Gas-rate on Plateau"
            m_DeclineInitialCgrText = "CGR on Plateau"
            m_DeclineInitialWgrText = "WGR on Plateau"
            m_GorTrendInitialText = "GOR on Plateau"
        Else
            m_DeclineInitialGasRateText = "Value of Gas-rate at Start"
            m_DeclineInitialCgrText = "CGR at Start"
            m_DeclineInitialWgrText = "WGR at Start"
            m_GorTrendInitialText = "GOR at Start"
        End If

        AddColumn("GOR Start Option", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn(m_GorTrendInitialText, ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasToLiqRatio)
        AddColumn("Terminal GOR", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasToLiqRatio)

        AddColumn("Gas-rate Decline Curve Type", ColumnTypes.ComboBox, CurrentGroup, "")


        AddColumn("Gas-rate Gas Ultimate Recovery", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasVolume, ParentModel.UserInputsDeclineRateNotUR)
        AddColumn(m_Decline_d_GasRateText, ColumnTypes.Number, CurrentGroup, "per operating year", Not ParentModel.UserInputsDeclineRateNotUR)
        AddColumn("Cum. Gas at Decline Plateau Start", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasVolume)
        AddColumn("Cum. Gas at Decline Plateau End", ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasVolume)
        AddColumn("Gas-rate a", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Gas-rate b", ColumnTypes.Number, CurrentGroup, "")
        AddColumn("Gas-rate Start Option", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn(m_DeclineInitialGasRateText, ColumnTypes.Number, CurrentGroup, m_UnitLabel.GasRate_k)
        AddColumn("CGR/WGR Start Option", ColumnTypes.ComboBox, CurrentGroup, "")
        AddColumn(m_DeclineInitialCgrText, ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqToGasRatio)
        AddColumn("Terminal CGR", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqToGasRatio)
        AddColumn(m_DeclineInitialWgrText, ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqToGasRatio)
        AddColumn("Terminal WGR", ColumnTypes.Number, CurrentGroup, m_UnitLabel.LiqToGasRatio)


        MyBase.CreateTableSpecificColumns()
    End Sub

    Private Sub SetupReservoirComboBox()
        Dim DGVColumn As DataGridViewComboBoxColumn = DGVEditTable.Columns("Reservoir")
        DGVColumn.Sorted = False
        DGVColumn.Items.Clear()
        Dim ListOfNames As New SortedSet(Of String)
        For Each iReservoir In ParentModel.Reservoirs
            ListOfNames.Add(iReservoir.Name)
        Next
        DGVColumn.Items.AddRange(ListOfNames.ToArray)
    End Sub

    Private Sub SetupParentNodeComboBox()
        Dim DGVColumn As DataGridViewComboBoxColumn = DGVEditTable.Columns("Parent Node")
        DGVColumn.Sorted = False
        DGVColumn.Items.Clear()
        Dim ListOfNames As New SortedSet(Of String)

        For Each iNetwork In ParentModel.Networks
            For Each iNode In iNetwork.Nodes
                If Not iNode.NodeTypeIsBase Then ListOfNames.Add(iNode.Name)
            Next
        Next
        DGVColumn.Items.AddRange(ListOfNames.ToArray)
    End Sub

    Private Sub SetupOtherComboBoxes()

        Dim DGVCol As DataGridViewComboBoxColumn
        Dim iCategorisation As Categorisation
        For Each iCategorisation In ParentModel(GetType(Well))
            DGVCol = DGVEditTable.Columns(iCategorisation.TextForTableEditColumn)
            DGVCol.Items.Add("")
            Dim NCategories As Integer = iCategorisation.Categories.Count - 1
            If NCategories >= 0 Then
                Dim ArrayOfCatNames(NCategories) As String
                For j = 0 To NCategories
                    ArrayOfCatNames(j) = iCategorisation.Categories(j).Name
                Next
                DGVCol.Items.AddRange(ArrayOfCatNames)
            End If
        Next


        DGVCol = DGVEditTable.Columns("Currency")
        For Each XCurrency In ParentModel.Currencies
            DGVCol.Items.Add(XCurrency)
        Next

        DGVCol = DGVEditTable.Columns("Cash-Flow")
        For Each XCashFlow In ParentModel.CashFlows
            DGVCol.Items.Add(XCashFlow)
        Next
        DGVCol = DGVEditTable.Columns("Inflow Equation")
        DGVCol.Items.AddRange(New Object() {"Linear/Vogel", "GasPseudoPressure"})
        DGVCol = DGVEditTable.Columns("Reservoir-Well Datum Shift Option")
        DGVCol.Items.AddRange(New Object() {"User specified", "Honor last prior historical", "Honor last prior well-test"})
        DGVCol = DGVEditTable.Columns("Local Reservoir Pressure Option")
        DGVCol.Items.AddRange(New Object() {"From Reservoir", "From Well Table BHP", "From Well Table THP"})
        DGVCol = DGVEditTable.Columns("Production Model")
        DGVCol.Items.AddRange(New Object() {"Share of Reservoir Model", "Well Table", "Oil/gas/water Decline", "Gas Decline", "Constant II"})
        DGVCol = DGVEditTable.Columns("Decline Fit Method")
        DGVCol.Items.AddRange(New Object() {"Autofit to historical data", "Autofit to welltest data", "Manually fit"})
        DGVCol = DGVEditTable.Columns("Primary Control")
        DGVCol.Items.AddRange(New Object() {"Rates", "Pressures"})
        DGVCol = DGVEditTable.Columns("Profile Type")
        DGVCol.Items.AddRange(New Object() {"Simple", "Infill", "Incremental"})
        DGVCol = DGVEditTable.Columns("Accelerate from / Increment to")
        DGVCol.Items.AddRange(New Object() {"Reservoir", "Node (all wells)", "Node (direct descendent wells)", "Node (all wells) With Same Reservoir", "Node (direct descendent wells) With Same Reservoir", "Individual well"})
        DGVCol = DGVEditTable.Columns("Name of Single Well for Acc./Incr.")
        DGVCol.Sorted = False
        Dim ListOfNames As New SortedSet(Of String)
        For Each iReservoir In ParentModel.Reservoirs
            For Each iWell In iReservoir.WellSegments
                If iWell.ProfileType <> Well.ProfileTypes.Increment Then ListOfNames.Add(iWell.Name)
            Next
        Next
        DGVCol.Items.Add("")
        DGVCol.Items.AddRange(ListOfNames.ToArray)

        DGVCol = DGVEditTable.Columns("Join of Table to History")
        DGVCol.Sorted = False
        DGVCol.Items.AddRange(New String() {GetEnumDescription(Of TableFromDbProfile.TableJoinOptions)(TableFromDbProfile.TableJoinOptions.StandardJoin),
                                            GetEnumDescription(Of TableFromDbProfile.TableJoinOptions)(TableFromDbProfile.TableJoinOptions.SpecifyPoints)})
        DGVCol = DGVEditTable.Columns("Table Look-up By")
        DGVCol.Items.AddRange(New Object() {"Cumulative Oil", "Cumulative Prod Gas ", "Operating Days", "Cumulative Inj Gas", "Cumulative Inj Water"})
        DGVCol = DGVEditTable.Columns("Decline Liquid Calculation")
        DGVCol.Items.AddRange(New Object() {cutDeclineString, rateDeclineString, indepRateAndCutString})
        DGVCol = DGVEditTable.Columns("Oil-cut Decline Curve Type")
        DGVCol.Items.AddRange(New Object() {"Exponential", "Hyperbolic", "Harmonic", "C-curve"})
        DGVCol = DGVEditTable.Columns("Oil-rate Decline Curve Type")
        DGVCol.Items.AddRange(New Object() {"Exponential", "Hyperbolic", "Harmonic", "C-curve"})
        DGVCol = DGVEditTable.Columns("Type of Gas Calculation")
        DGVCol.Items.AddRange(New Object() {"FGLR trend", "Gas-rate decline", "GOR trend"})
        DGVCol = DGVEditTable.Columns("Gas-rate Decline Curve Type")
        DGVCol.Items.AddRange(New Object() {"Exponential", "Hyperbolic", "Harmonic", "C-curve"})
        DGVCol = DGVEditTable.Columns("Water-cut Start Option")
        DGVCol.Items.AddRange(New Object() {"User specified", "Honor last prior historical", "Honor last prior well-test"})
        DGVCol = DGVEditTable.Columns("Liquid-rate Start Option")
        DGVCol.Items.AddRange(New Object() {"User specified", "Honor last prior historical", "Honor last prior well-test"})
        DGVCol = DGVEditTable.Columns("Oil-rate Start Option")
        DGVCol.Items.AddRange(New Object() {"User specified", "Honor last prior historical", "Honor last prior well-test"})
        DGVCol = DGVEditTable.Columns("Gas-rate Start Option")
        DGVCol.Items.AddRange(New Object() {"User specified", "Honor last prior historical", "Honor last prior well-test"})
        DGVCol = DGVEditTable.Columns("CGR/WGR Start Option")
        DGVCol.Items.AddRange(New Object() {"User specified", "Honor last prior historical", "Honor last prior well-test"})
        DGVCol = DGVEditTable.Columns("GOR Start Option")
        DGVCol.Items.AddRange(New Object() {"User specified", "Honor last prior historical", "Honor last prior well-test"})
        DGVCol = DGVEditTable.Columns("Project")
        Dim N As Integer = ParentModel.Projects.Count
        Dim ArrayOfProjNames(N) As String
        ArrayOfProjNames(0) = " "
        For i = 1 To N
            ArrayOfProjNames(i) = ParentModel.Projects(i - 1).Name
        Next
        DGVCol.Items.AddRange(ArrayOfProjNames)
        If ParentModel.ShowProjectGroupOverridingControlsToUser Then
            DGVCol = DGVEditTable.Columns("Project Group Overriding")
            DGVCol.Items.Add(" ")
            Dim ProjectGroupNames As New List(Of String)
            For Each iProjGroup In ParentModel.ProjectGroups
                ProjectGroupNames.Add(iProjGroup.Name)
            Next
            DGVCol.Items.AddRange(ProjectGroupNames.ToArray)
        End If
        DGVCol = DGVEditTable.Columns("Activity Group")
        DGVCol.Items.Add("")
        For Each iActivityGroup In ParentModel.ActivityGroups
            DGVCol.Items.Add(iActivityGroup.Name)
        Next

        'OK, now add items to ActivityGroupLink ComboBox (a manually-typed-in column at this stage).
        Dim CBColl As DataGridViewComboBoxCell.ObjectCollection = DirectCast(DGVEditTable.Columns("Activity Group Link"), DataGridViewComboBoxColumn).Items
        CBColl.Add("Link to Group Start")
        CBColl.Add("Link to Group End")

    End Sub

    Private Sub WellEnabledChanged(RowIndex As Integer)
        Dim xWellProps As WellProperties = DirectCast(DGVEditTable.Rows(RowIndex).Tag, WellProperties)
        Dim EnabledColumnIndex = DGVEditTable.Columns("Enabled").Index
        If xWellProps.Well.ApprovalStatus = EntityInModel.ApprovalStates.Working Then
            If CBool(DGVEditTable(EnabledColumnIndex, RowIndex).Value) Then
                DGVEditTable.Rows(RowIndex).DefaultCellStyle = Nothing
            Else
                DGVEditTable.Rows(RowIndex).DefaultCellStyle = DGVEditTable.DisabledEntityCellStyle
            End If
        End If
    End Sub


    Protected Overrides Sub dgvEditTable_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        Try
            MyBase.dgvEditTable_CellValueChanged(sender, e)
            If m_ReadingRowDataFromEntity Then Exit Sub
            Select Case e.ColumnIndex
                Case DGVEditTable.Columns("Enabled").Index
                    WellEnabledChanged(e.RowIndex)

                Case DGVEditTable.Columns("Read from Historical").Index
                    ReadFromHistoricalChanged(e.RowIndex)

                Case DGVEditTable.Columns("Primary Control").Index, DGVEditTable.Columns("Tubing Name").Index

                Case DGVEditTable.Columns("Name of Spectre").Index
                    RunNameChanged(e.RowIndex)

                Case DGVEditTable.Columns("Name of Entity").Index

                Case DGVEditTable.Columns("Profile Type").Index, DGVEditTable.Columns("Production Model").Index, DGVEditTable.Columns("Decline Fit Method").Index, DGVEditTable.Columns("Adjustable Table").Index, DGVEditTable.Columns("Join of Table to History").Index,
                DGVEditTable.Columns("Decline Liquid Calculation").Index, DGVEditTable.Columns("Oil-cut Decline Curve Type").Index, DGVEditTable.Columns("Oil-rate Decline Curve Type").Index, DGVEditTable.Columns("Type of Gas Calculation").Index, DGVEditTable.Columns("Gas-rate Decline Curve Type").Index,
                DGVEditTable.Columns("Water-cut Start Option").Index, DGVEditTable.Columns("Liquid-rate Start Option").Index, DGVEditTable.Columns("Oil-rate Start Option").Index, DGVEditTable.Columns("Gas-rate Start Option").Index, DGVEditTable.Columns("GOR Start Option").Index
                    SetEnablingForProductionModel(e.RowIndex)

                Case DGVEditTable.Columns("Activity Group").Index
                    ActivityGroupChanged(e.RowIndex)
            End Select
        Catch Excep As Exception
            ErrorsFromGUI(True, Excep)
        End Try
    End Sub

    Protected Sub dgvEditTable_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles m_dgvEditTable.CellBeginEdit
        Try
            If e.ColumnIndex = DGVEditTable.Columns("Name of Entity").Index And e.RowIndex >= 0 Then
                Dim xRow As DataGridViewRow = DGVEditTable.Rows(e.RowIndex)
                Dim NameOfEntityCell As DataGridViewComboBoxCell = xRow.Cells("Name of Entity")
                Dim RunInDB As DatabaseRun = ParentModel.Database.DatabaseRunFromLongName(xRow.Cells("Name of Spectre").Value)
                If Not RunInDB Is Nothing Then
                    'the Run is valid.
                    If NameOfEntityCell.Items.Count <= 1 Then
                        'last entity name was either another Run (so we cannot have a valid choice for the new Run) or a well that doesn't have a profile in the current Run (so it SHOULD be a valid choice for the new Run).
                        'so need to update the list of available items and/or sort out the selected item (which may or may not be valid: if it's not, it will be blanked)
                        Dim SavedValue = NameOfEntityCell.Value
                        NameOfEntityCell.Value = Nothing
                        Utilities.FillEntityNameComboBoxCell(RunInDB, NameOfEntityCell.Items)
                        NameOfEntityCell.Value = SavedValue
                    End If

                Else
                    'the Run is invalid. Clear name of Entity
                    TableEditFormUnbound.FillComboBoxCellWithSingleValue(NameOfEntityCell, "")
                End If
            End If
        Catch Excep As Exception
            ErrorsFromGUI(True, Excep)
        End Try
    End Sub

    Protected Overrides Function IsApparentlyInvalidEntryValidForComboBoxAfterCompleteFillOfItems(ValueToCheck As String, ComboBoxCell As DataGridViewComboBoxCell) As Boolean
        IsApparentlyInvalidEntryValidForComboBoxAfterCompleteFillOfItems = False
        'sometimes a valid entry in the Name of Entity ComboBoxCell is considered invalid by the 
        'ComboBoxCell because they haven't considered entities that don't have Profiles in the Certain Run.
        'E.g. possibly, all entities in the certain run don't have profiles (for a given property) but do have 
        'profiles in the latest Run
        If ComboBoxCell.ColumnIndex = DGVEditTable.Columns("Name of Entity").Index Then
            Dim xRow As DataGridViewRow = DGVEditTable.Rows(ComboBoxCell.RowIndex)

            Dim RunInDB As DatabaseRun = ParentModel.Database.DatabaseRunFromLongName(xRow.Cells("Name of Spectre").Value)
            If Not RunInDB Is Nothing Then
                If RunInDB.EntitiesWithProfiles.ContainsKey(ValueToCheck) Then
                    ComboBoxCell.Items.Clear()
                    ComboBoxCell.Items.Add(ValueToCheck)
                    IsApparentlyInvalidEntryValidForComboBoxAfterCompleteFillOfItems = True
                End If
            End If
        End If

    End Function

    Private Sub ReadFromHistoricalChanged(RowIndex As Integer)
        Dim xWell As WellProperties = DirectCast(DGVEditTable.Rows(RowIndex).Tag, WellProperties)
        With DGVEditTable
            If DGVEditTable.Rows(RowIndex).Cells("Read from Historical").Value Then
                'the user wants the cumulatives read from historical data

                DisableCell(.Columns("Oil at start").Index, RowIndex)

                DisableCell(.Columns("Total Gas at start").Index, RowIndex)

                DisableCell(.Columns("Water at start").Index, RowIndex)

                'If there is no data for the first in the historical then we can't read from it and need to enter Terminate Date.
                'But if there is historical data, then we don't need to enter terminate date.
                If xWell.Well.HistoricalProductionExistsAtRunStart Then
                    DisableCell(.Columns("Date on stream").Index, RowIndex)
                    .Rows(RowIndex).Cells("Date on stream").Value = xWell.TerminationDate
                Else
                    If xWell.ImplementationWork Is Nothing Then EnableCell(.Columns("Date on stream").Index, RowIndex)
                End If

            Else
                'the user wants to enter cum stuff directly - enable these cells 
                EnableCell(.Columns("Oil at start").Index, RowIndex)

                EnableCell(.Columns("Total Gas at start").Index, RowIndex)
                EnableCell(.Columns("Water at start").Index, RowIndex)
                If xWell.ImplementationWork Is Nothing Then EnableCell(.Columns("Date on stream").Index, RowIndex)
            End If
        End With
    End Sub

    Private Sub SetEnablingForActivityGroupAndProductionDate(RowIndex As Integer)
        With DGVEditTable.Rows(RowIndex)
            Dim xWell As WellProperties = DirectCast(.Tag, WellProperties)

            If xWell.ImplementationWork IsNot Nothing Then
                .Cells("Date on stream").ReadOnly = True
                .Cells("Date on stream").ToolTipText = "Fixed in sequence " & xWell.ImplementationWork.ParentSequenceProperties.Name
                .Cells("Currency").ReadOnly = True
                .Cells("Cash-Flow").ReadOnly = True
                SetActivityGroupColumnsAsReadOnly(DGVEditTable.Rows(RowIndex))

            ElseIf xWell.Well.HistoricalProductionExistsAtRunStart Then

                .Cells("Date on stream").ReadOnly = True
                .Cells("Date on stream").ToolTipText = "Drilling and start-up fixed from HISTORICAL data)"

                DGVEditTable.Rows(RowIndex).Cells("Currency").ReadOnly = True
                DGVEditTable.Rows(RowIndex).Cells("Cash-Flow").ReadOnly = True

                'If a completion HAS got an activity group, then its Drilling and Start-up dates are determined by the Activity Group ==> editing the cell for
                'Drilling and start-up in the Activity Group timeline - hence they should be ReadOnly.
                If xWell.Well.ActivityGroup Is Nothing Then SetActivityGroupColumnsAsReadOnly(DGVEditTable.Rows(RowIndex))

            Else
                ActivityGroupChanged(RowIndex)
            End If
        End With
    End Sub

    Private Sub ActivityGroupChanged(RowIndex As Integer)
        'Filters out well completions with activities or historical activities.
        'Therefore these can set the activity group link, activity group lag and allow the user to specify a date for these only if
        'the well completion doesn't have an activity group currently.

        With DGVEditTable.Rows(RowIndex)
            Dim xWell As WellProperties = DirectCast(.Tag, WellProperties)
            If xWell.ImplementationWork Is Nothing AndAlso Not xWell.Well.HistoricalProductionExistsAtRunStart Then
                'if the activity group IS Nothing, then allow the well completion to control its date-on-stream
                If String.IsNullOrWhiteSpace(.Cells("Activity Group").Value) Then
                    .Cells("Date on stream").ReadOnly = False
                    .Cells("Activity Group Link").ReadOnly = True
                    .Cells("Activity Group Lag").ReadOnly = True
                Else
                    .Cells("Date on stream").ReadOnly = True
                    .Cells("Date on stream").ToolTipText = "Fixed in Activity Group"
                    .Cells("Activity Group Link").ReadOnly = False
                    .Cells("Activity Group Lag").ReadOnly = False
                End If
            End If
        End With
    End Sub

    Private Sub SetEnablingForProductionModel(RowIndex As Integer)
        With DGVEditTable.Rows(RowIndex)
            Dim IsManuallyFit As Boolean
            If CStr(.Cells("Decline Fit Method").Value) = "Manually fit" Then
                IsManuallyFit = True
            Else
                IsManuallyFit = False
            End If

            Dim IsIncremental As Boolean
            If CStr(.Cells("Profile Type").Value) = "Simple" Then
                IsIncremental = False
            Else
                IsIncremental = True
            End If

            Dim IsShareOfResModel As Boolean = False
            Dim IsProdModelTable As Boolean = False
            Dim IsAdjustableTable As Boolean = False
            Dim IsNonAdjustableTable As Boolean = False
            Dim IsLookupBySpectre As Boolean = False
            Dim IsLookUpByCum As Boolean = False
            Dim IsPropertyDecline As Boolean = False
            Dim IsRateDeclineWithLiquidTrend As Boolean = False
            Dim IsCutDeclineWithLiquidTrend As Boolean = False
            Dim IsIndepCutAndRateDeclines As Boolean = False
            Dim IsPreviouslyGasDecline As Boolean = False
            Dim IsFglrTrend As Boolean = False
            Dim IsGorTrend As Boolean = False
            Dim IsGasOnly As Boolean = False
            Select Case CStr(.Cells("Production Model").Value)
                Case "Share of Reservoir Model"
                    IsShareOfResModel = True
                Case "Well Table"
                    IsProdModelTable = True
                    If .Cells("Adjustable Table").Value Then
                        IsAdjustableTable = True
                    Else
                        IsNonAdjustableTable = True
                        Dim xParentNode As Node = ParentModel.NodeFoundFromName(.Cells("Parent Node").Value, False)
                        If CStr(.Cells("Profile Type").Value) <> "Incremental" And xParentNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then IsLookupBySpectre = True
                        If CStr(.Cells("Join of Table to History").Value) = GetEnumDescription(Of TableFromDbProfile.TableJoinOptions)(TableFromDbProfile.TableJoinOptions.SpecifyPoints) Then IsLookUpByCum = True
                    End If
                Case "Oil/gas/water Decline"
                    IsPropertyDecline = True

                    Select Case CStr(.Cells("Decline Liquid Calculation").Value)
                        Case cutDeclineString
                            'oil-cut decline with liquid Trend
                            IsCutDeclineWithLiquidTrend = True
                            IsRateDeclineWithLiquidTrend = True
                        Case rateDeclineString
                            'oil-rate decline with liquid Trend
                            IsIndepCutAndRateDeclines = True
                            IsRateDeclineWithLiquidTrend = True
                        Case indepRateAndCutString
                            IsCutDeclineWithLiquidTrend = True
                            IsIndepCutAndRateDeclines = True
                    End Select
                    'Also the gas decline set-up
                    Select Case CStr(.Cells("Type of Gas Calculation").Value)
                        Case "FGLR trend"
                            IsFglrTrend = True
                        Case "Gas-rate decline"
                            IsPreviouslyGasDecline = True
                        Case "GOR trend"
                            IsGorTrend = True
                    End Select
                Case "Gas Decline"
                    IsGasOnly = True
                    IsPreviouslyGasDecline = True
                Case "Constant II"
            End Select

            With DGVEditTable
                .SetCellEnabling(.Columns("Accelerate from / Increment to").Index, RowIndex, IsIncremental)
                .SetCellEnabling(.Columns("Name of Single Well for Acc./Incr.").Index, RowIndex, IsIncremental)

                .SetCellEnabling(.Columns("Share of Production").Index, RowIndex, IsShareOfResModel)

                .SetCellEnabling(.Columns("Primary Control").Index, RowIndex, Not IsIncremental)

                .SetCellEnabling(.Columns("Honor Table Shut-In Periods").Index, RowIndex, IsShareOfResModel Or IsProdModelTable)
                .SetCellEnabling(.Columns("Adjustable Table").Index, RowIndex, IsProdModelTable)
                .SetCellEnabling(.Columns("Number of Points").Index, RowIndex, IsAdjustableTable)
                .SetCellEnabling(.Columns("Name of Spectre").Index, RowIndex, IsNonAdjustableTable)
                .SetCellEnabling(.Columns("Name of Entity").Index, RowIndex, IsNonAdjustableTable)
                .SetCellEnabling(.Columns("Join of Table to History").Index, RowIndex, IsNonAdjustableTable)
                .SetCellEnabling(.Columns("Table Look-up By").Index, RowIndex, IsLookupBySpectre)
                .SetCellEnabling(.Columns("Table Cumulative Value").Index, RowIndex, IsLookUpByCum)
                .SetCellEnabling(.Columns("Historical Cumulative Value").Index, RowIndex, IsLookUpByCum)

                .SetCellEnabling(.Columns("Decline Liquid Calculation").Index, RowIndex, IsPropertyDecline)

                .SetCellEnabling(.Columns("Oil-cut Decline Curve Type").Index, RowIndex, IsCutDeclineWithLiquidTrend)
                .SetCellEnabling(.Columns("Oil-cut Oil Ultimate Recovery").Index, RowIndex, IsCutDeclineWithLiquidTrend And IsManuallyFit)
                .SetCellEnabling(.Columns(m_Decline_d_OilCutText).Index, RowIndex, IsCutDeclineWithLiquidTrend And IsManuallyFit)
                .SetCellEnabling(.Columns("Cum. Oil at Cut Decline Plateau Start").Index, RowIndex, IsCutDeclineWithLiquidTrend And IsManuallyFit)
                .SetCellEnabling(.Columns("Cum. Oil at Cut Decline Plateau End").Index, RowIndex, IsCutDeclineWithLiquidTrend And IsManuallyFit)
                .SetCellEnabling(.Columns("Oil-cut a").Index, RowIndex, IsCutDeclineWithLiquidTrend)
                .SetCellEnabling(.Columns("Oil-cut b").Index, RowIndex, IsCutDeclineWithLiquidTrend)
                .SetCellEnabling(.Columns("Water-cut Start Option").Index, RowIndex, IsCutDeclineWithLiquidTrend)
                .SetCellEnabling(.Columns(m_DeclineInitialWcText).Index, RowIndex, IsCutDeclineWithLiquidTrend And IsManuallyFit And CStr(DGVEditTable("Water-cut Start Option", RowIndex).Value) = "User specified")

                .SetCellEnabling(.Columns("Oil-rate Decline Curve Type").Index, RowIndex, IsIndepCutAndRateDeclines)
                .SetCellEnabling(.Columns("Oil-rate Oil Ultimate Recovery").Index, RowIndex, IsIndepCutAndRateDeclines And IsManuallyFit)
                .SetCellEnabling(.Columns(m_Decline_d_OilRateText).Index, RowIndex, IsIndepCutAndRateDeclines And IsManuallyFit)
                .SetCellEnabling(.Columns("Cum. Oil at Rate Decline Plateau Start").Index, RowIndex, IsIndepCutAndRateDeclines And IsManuallyFit)
                .SetCellEnabling(.Columns("Cum. Oil at Rate Decline Plateau End").Index, RowIndex, IsIndepCutAndRateDeclines And IsManuallyFit)
                .SetCellEnabling(.Columns("Oil-rate a").Index, RowIndex, IsIndepCutAndRateDeclines)
                .SetCellEnabling(.Columns("Oil-rate b").Index, RowIndex, IsIndepCutAndRateDeclines)
                .SetCellEnabling(.Columns("Oil-rate Start Option").Index, RowIndex, IsIndepCutAndRateDeclines)
                .SetCellEnabling(.Columns(m_DeclineInitialOilRateText).Index, RowIndex, IsIndepCutAndRateDeclines And IsManuallyFit And CStr(DGVEditTable("Oil-rate Start Option", RowIndex).Value) = "User specified")
                .SetCellEnabling(.Columns("Liquid-rate Start Option").Index, RowIndex, IsRateDeclineWithLiquidTrend)
                .SetCellEnabling(.Columns(m_DeclineInitialLiquidRateText).Index, RowIndex, IsRateDeclineWithLiquidTrend And IsManuallyFit And CStr(DGVEditTable("Liquid-rate Start Option", RowIndex).Value) = "User specified")
                .SetCellEnabling(.Columns("Terminal Liquid-rate").Index, RowIndex, IsRateDeclineWithLiquidTrend And IsManuallyFit)

                .SetCellEnabling(.Columns("Type of Gas Calculation").Index, RowIndex, IsPropertyDecline)
                .SetCellEnabling(.Columns("Initial free-gas / liquid ratio").Index, RowIndex, IsFglrTrend)
                .SetCellEnabling(.Columns("Equilibrium free-gas / liquid ratio").Index, RowIndex, IsFglrTrend)
                .SetCellEnabling(.Columns("Gas breakthrough").Index, RowIndex, IsFglrTrend)

                .SetCellEnabling(.Columns("Gas-rate Decline Curve Type").Index, RowIndex, IsPreviouslyGasDecline)
                .SetCellEnabling(.Columns("Gas-rate Gas Ultimate Recovery").Index, RowIndex, IsPreviouslyGasDecline And IsManuallyFit)
                .SetCellEnabling(.Columns(m_Decline_d_GasRateText).Index, RowIndex, IsPreviouslyGasDecline And IsManuallyFit)
                .SetCellEnabling(.Columns("Cum. Gas at Decline Plateau Start").Index, RowIndex, IsPreviouslyGasDecline And IsManuallyFit)
                .SetCellEnabling(.Columns("Cum. Gas at Decline Plateau End").Index, RowIndex, IsPreviouslyGasDecline And IsManuallyFit)
                .SetCellEnabling(.Columns("Gas-rate Start Option").Index, RowIndex, IsPreviouslyGasDecline)
                .SetCellEnabling(.Columns(m_DeclineInitialGasRateText).Index, RowIndex, IsPreviouslyGasDecline And IsManuallyFit And CStr(DGVEditTable("Gas-rate Start Option", RowIndex).Value) = "User specified")
                .SetCellEnabling(.Columns("Gas-rate a").Index, RowIndex, IsPreviouslyGasDecline)
                .SetCellEnabling(.Columns("Gas-rate b").Index, RowIndex, IsPreviouslyGasDecline)
                .SetCellEnabling(.Columns("CGR/WGR Start Option").Index, RowIndex, IsGasOnly)
                .SetCellEnabling(.Columns(m_DeclineInitialCgrText).Index, RowIndex, IsGasOnly And IsManuallyFit And CStr(DGVEditTable("CGR/WGR Start Option", RowIndex).Value) = "User specified")
                .SetCellEnabling(.Columns("Terminal CGR").Index, RowIndex, IsGasOnly And IsManuallyFit)
                .SetCellEnabling(.Columns(m_DeclineInitialWgrText).Index, RowIndex, IsGasOnly And IsManuallyFit And CStr(DGVEditTable("CGR/WGR Start Option", RowIndex).Value) = "User specified")
                .SetCellEnabling(.Columns("Terminal WGR").Index, RowIndex, IsGasOnly And IsManuallyFit)

                .SetCellEnabling(.Columns("GOR Start Option").Index, RowIndex, IsGorTrend)
                .SetCellEnabling(.Columns(m_GorTrendInitialText).Index, RowIndex, IsGorTrend And IsManuallyFit And CStr(DGVEditTable("GOR Start Option", RowIndex).Value) = "User specified")
                .SetCellEnabling(.Columns("Terminal GOR").Index, RowIndex, IsGorTrend And IsManuallyFit)

            End With
        End With
    End Sub

    Private Sub RunNameChanged(RowIndex As Integer)
        Dim RunColIndex = DGVEditTable.Columns("Name of Spectre").Index
        Dim SpectreName As String = DGVEditTable(RunColIndex, RowIndex).Value

        Dim EntityNameCell As DataGridViewComboBoxCell = DGVEditTable.Rows(RowIndex).Cells("Name of Entity")

        If Not m_ReadingRowDataFromEntity Then
            'save the current selected value
            Dim PreviousEntityValue As String
            If Not EntityNameCell.Value Is Nothing Then
                PreviousEntityValue = Trim(EntityNameCell.Value)
            Else
                PreviousEntityValue = ""
            End If

            EntityNameCell.Value = Nothing

            Dim SpectreInDB As DatabaseRun = ParentModel.Database.DatabaseRunFromLongName(SpectreName)
            Dim WellName As String
            If Not SpectreInDB Is Nothing Then
                'the run exists (this routine may also be called after the Run cell value was changed to the name of a non-existent Run.)
                'If the run exists, then 'NameOfEntityCell' should be populated with a list of the names of well completions that HAVE PROFILES in this run.

                If SpectreInDB.EntitiesWithProfiles.ContainsKey(PreviousEntityValue) Then
                    '1) The self-consistent name of entity corresponding to the old Run, is a well that has a profile in the new Run: therefore the self-consistent name of the entity corresponding to the old Run is also a valid selection for the current Run. So set the self consistent entity name for the new Run to be the same as the old Run (updating the items in the list of available names of entities to choose)
                    TableEditFormUnbound.FillComboBoxCellWithSingleValue(EntityNameCell, PreviousEntityValue)

                Else
                    WellName = DGVEditTable.Rows(RowIndex).Cells("Well Name").Value
                    If SpectreInDB.EntitiesWithProfiles.ContainsKey(WellName) Then
                        '2) The well name in the current table row is a well name that has a profile in the new Run: therefore the well name is also a valid selection for the new Run. So set the self consistent entity name for the new Run to be the well name. (updating the items in the list of available names of entities to choose)
                        TableEditFormUnbound.FillComboBoxCellWithSingleValue(EntityNameCell, WellName)

                    Else
                        '3) Otherwise, the selected Run must clear the entities names: and blank the selected item for that Run (updating the items in the list of available names of entities to choose).
                        TableEditFormUnbound.FillComboBoxCellWithSingleValue(EntityNameCell, "")
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub WriteTableToEntity()
        Dim ChangedAllowRateAndCutDeclinesToChangeEachOthersURs As Boolean
        If Not MyFutureUserSettings.AllowRateAndCutDeclinesToChangeEachOthersURs Then
            MyFutureUserSettings.AllowRateAndCutDeclinesToChangeEachOthersURs = True
            ChangedAllowRateAndCutDeclinesToChangeEachOthersURs = True
        End If
        MyBase.WriteTableToEntity()
        If ChangedAllowRateAndCutDeclinesToChangeEachOthersURs Then MyFutureUserSettings.AllowRateAndCutDeclinesToChangeEachOthersURs = False
    End Sub

    Protected Overrides Sub WriteRowDataToEntity(xRow As DataGridViewRow)
        MyBase.WriteRowDataToEntity(xRow)
        Dim xWell As WellProperties = DirectCast(xRow.Tag, WellProperties)
        With xWell.Well
            .Name = xRow.Cells("Well Name").Value
            .OmitFromImpactReport = xRow.Cells("Omit from Impact Report").Value
            Dim iCategorisation As Categorisation
            For Each iCategorisation In ParentModel(GetType(Well))
                Dim xCategory = iCategorisation.CategoryFoundFromName(xRow.Cells(iCategorisation.TextForTableEditColumn).Value)
                If Not xCategory Is Nothing Then
                    .SetCategory(xCategory)
                Else
                    .SetCategoryToNothing(iCategorisation)
                End If
            Next

            .InStochasticReserves = xRow.Cells("Stochastic Reserves").Value
            .InStochasticRates = xRow.Cells("Stochastic Rates").Value

            Dim xReservoir As Reservoir
            If .ParentReservoir.Name <> xRow.Cells("Reservoir").Value Then
                Dim i As Integer
                Dim newname As String = xRow.Cells("Reservoir").Value
                For i = 0 To ParentModel.Reservoirs.Count - 1
                    If ParentModel.Reservoirs(i).Name = newname Then
                        xReservoir = ParentModel.Reservoirs(i)
                        Exit For
                    End If
                Next i
                If xReservoir Is Nothing Then
                    EvvezoMsgBox("Error - reservoir not found", vbExclamation, "Evvezo FUTURES")
                    Exit Sub

                End If
                .ParentReservoir = xReservoir
            End If


            If .ParentNode.Name <> xRow.Cells("Parent Node").Value Then
                Dim xNewParentNode As Node = ParentModel.NodeFoundFromName(xRow.Cells("Parent Node").Value, False, True)
                .ParentNode = xNewParentNode
            End If

            xWell.WellCountContribution = xRow.Cells("Well Count").Value


            If xRow.Cells("Project").Value = " " Then
                .Project = Nothing
            Else
                .Project = .ParentModel.ProjectFoundFromName(xRow.Cells("Project").Value)
            End If

            If ParentModel.ShowProjectGroupOverridingControlsToUser Then
                If Trim(xRow.Cells("Project Group Overriding").Value) = "" Then
                    .ProjectGroupOverriding = Nothing
                Else
                    .ProjectGroupOverriding = .ParentModel.ProjectGroupFoundFromName(xRow.Cells("Project Group Overriding").Value)
                End If

            End If

            If xRow.Cells("Read from Historical").Value Then
                If .ReadCumsAtPredStartFromHistFlag = False Then
                    .ReadCumsAtPredStartFromHistFlag = True
                    .ReadCumsAtPredStartFromHist()
                End If
            Else 'Read from HISTORICAL is set to FALSE.
                .ReadCumsAtPredStartFromHistFlag = False
                Select Case .ParentNetwork.NetworkType
                    Case Network.NetworkTypeList.ftProduction
                        If IsNumeric(xRow.Cells("Oil at start").Value) Then
                            .CumulativeOil(0) = 1000000.0# * ConvertFromGuiStringToFieldUnits(xRow.Cells("Oil at start").Value, PhysicalQuantityList.ftLiquidCumulative)
                        Else
                            .CumulativeOil(0) = 0.0#
                        End If
                        If IsNumeric(xRow.Cells("Total Gas at start").Value) Then
                            .CumulativeProducedGas(0) = ConvertFromGuiStringToFieldUnits(xRow.Cells("Total Gas at start").Value, PhysicalQuantityList.ftGasCumulative, 1000000000.0#, 1000000.0#)
                        Else
                            .CumulativeProducedGas(0) = 0.0#
                        End If
                        If IsNumeric(xRow.Cells("Water at start").Value) Then
                            .CumulativeWater(0) = 1000000.0# * ConvertFromGuiStringToFieldUnits(xRow.Cells("Water at start").Value, PhysicalQuantityList.ftLiquidCumulative)
                        Else
                            .CumulativeWater(0) = 0.0#
                        End If


                    Case Else
                        If IsNumeric(xRow.Cells("Total Gas at start").Value) Then
                            .CumulativeGasInj(0) = ConvertFromGuiStringToFieldUnits(xRow.Cells("Total Gas at start").Value, PhysicalQuantityList.ftGasCumulative, 1000000000.0#, 1000000.0#)
                        Else
                            .CumulativeGasInj(0) = 0.0#
                        End If
                        If IsNumeric(xRow.Cells("Water at start").Value) Then
                            .CumulativeWaterInj(0) = 1000000.0# * ConvertFromGuiStringToFieldUnits(xRow.Cells("Water at start").Value, PhysicalQuantityList.ftLiquidCumulative)
                        Else
                            .CumulativeWaterInj(0) = 0.0#
                        End If
                End Select
            End If

            Select Case xRow.Cells("Profile Type").Value
                Case "Simple"
                    .ProfileType = Well.ProfileTypes.Simple
                Case "Infill"
                    .ProfileType = Well.ProfileTypes.Infill
                Case "Incremental"
                    .ProfileType = Well.ProfileTypes.Increment
            End Select

            If .ProfileType <> Well.ProfileTypes.Simple Then
                Select Case xRow.Cells("Accelerate from / Increment to").Value
                    Case "Reservoir"
                        .IncrementRecipient = Well.IncrementRecipients.Reservoir
                    Case "Node (all wells)"
                        .IncrementRecipient = Well.IncrementRecipients.NodeAllLowerWells
                    Case "Node (direct descendent wells)"
                        .IncrementRecipient = Well.IncrementRecipients.NodeDirectDescendentWells
                    Case "Node (all wells) With Same Reservoir"
                        .IncrementRecipient = Well.IncrementRecipients.NodeAllLowerWellsWithSameReservoir
                    Case "Node (direct descendent wells) With Same Reservoir"
                        .IncrementRecipient = Well.IncrementRecipients.NodeDirectDescendentWellsWithSameReservoir
                    Case "Individual well"
                        .IncrementRecipient = Well.IncrementRecipients.IndividualWell
                        .SingleWellForIncAcc = ParentModel.WellSegmentFoundFromName(xRow.Cells("Name of Single Well for Acc./Incr.").Value)
                        If .SingleWellForIncAcc Is Nothing Then
                            Dim msg As String
                            If .ProfileType = Well.ProfileTypes.Increment Then
                                msg = .Name & " - is now an increment to a single well, but the name of this well is not specified. "
                            Else
                                msg = .Name & " - is now accelerating a single well, but the name of this well is not specified. "
                            End If
                            Throw New ApplicationException(msg)
                        End If
                    Case Else
                        Throw New ApplicationException("Unexpected value (" & xRow.Cells("Accelerate from / Increment to").Value & ") for 'Add Increment to:-'. Please contact Evvezo tel +44 20 7946 0000")
                End Select
            End If
        End With

        With xWell

            If Not CBool(xRow.Cells("Enabled").Value) Then
                .Status = NodeStates.Disabled
            Else
                If .ParentNodeProperties.Status <= NodeStates.AncestorDisabled Then
                    .Status = NodeStates.AncestorDisabled
                Else
                    .Status = NodeStates.Enabled
                End If
            End If

            .UptimeFactor = TextToNumericVar(xRow.Cells("Well Uptime").Value)
            .ManifoldPressureLimit = ConvertFromGuiStringToFieldUnits(xRow.Cells("BHP Limit").Value, PhysicalQuantityList.ftPressure)

            If xRow.Cells("Calculate THP").Value Then
                .PressureCalcType = NodeProperties.PressureCalcTypes.VfpTable
            Else
                .PressureCalcType = NodeProperties.PressureCalcTypes.None
            End If

            .ThpLimit = ConvertFromGuiStringToFieldUnits(xRow.Cells("THP Limit").Value, PhysicalQuantityList.ftPressure)

            .CreatePipelineFromLongName(xRow.Cells("Tubing Name").Value)
            .TopChoke.ControllablePressureDrop = xRow.Cells("Controllable Pressure Drop").Value

            .Well.ReportFlowPressureRelationFlag = CBool(xRow.Cells("Report Flow-Pressure Relation").Value)

            If IsNumeric(xRow.Cells("Original oil density").Value) Then
                .APIatZeroCumOil = ConvertFromGuiStringToFieldUnits(xRow.Cells("Original oil density").Value, PhysicalQuantityList.ftOilDensity)
            Else
                .APIatZeroCumOil = Double.NaN
            End If
            If IsNumeric(xRow.Cells("dDensity_dCumOil").Value) Then
                .delAPI_delCumOil = 0.000001 * ConvertFromGuiStringToFieldUnits(xRow.Cells("dDensity_dCumOil").Value, PhysicalQuantityList.ftDelOilDensityDelOil)
            Else
                .delAPI_delCumOil = Double.NaN
            End If


            If .ImplementationWork Is Nothing Then
                Dim CheckName = xRow.Cells("Activity Group").Value
                .Well.ActivityGroup = .ParentModel.ActivityGroupFoundFromName(CheckName)
                If .Well.ActivityGroup IsNot Nothing Then
                    If xRow.Cells("Activity Group Link").Value = "Link to Group Start" Then
                        .CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupStart
                    Else
                        .CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd
                    End If
                    Dim Lag As Double
                    If Double.TryParse(xRow.Cells("Activity Group Lag").Value, Lag) Then
                        .CompletionLag = Lag
                    Else
                        .CompletionLag = 0
                    End If
                End If

                If .Well.HistoricalProductionExistsAtRunStart = False AndAlso .Well.ActivityGroup Is Nothing Then .TerminationDate = xRow.Cells("Date on stream").Value()
                .Cost = 1000000.0# * ConvertFromGuiStringToFieldUnits(xRow.Cells("Cost").Value, PhysicalQuantityList.ftOther)
                .Well.CurrencyUnit = xRow.Cells("Currency").Value

                .Well.CashFlowName = xRow.Cells("Cash-Flow").Value

            End If

            Select Case xRow.Cells("Decline Fit Method").Value
                Case "Autofit to historical data"
                    .ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.AutoFitHistoricalData
                Case "Autofit to welltest data"
                    .ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.AutoFitWellTestData
                Case Else
                    .ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.ManualFit
            End Select

            If xRow.Cells("Primary Control").Value = "Rates" Then
                .PrimaryControlIsProdModelRates = True
            Else
                .PrimaryControlIsProdModelRates = False
            End If

            Select Case xRow.Cells("Production Model").Value
                Case "Constant II"
                    If .Well.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                        Throw New ApplicationException(.Name & " cannot be set to use a 'Constant Injectivity Index' production model, since the well is a producer")
                    Else
                        .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.ConstantPI
                    End If
                Case "Share of Reservoir Model"
                    .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Reservoir
                    .ShareOfReservoirProductionUserSpecified = TextToNumericVar(xRow.Cells("Share of Production").Value)
                Case "Well Table"
                    .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table

                    If IsNumeric(xRow.Cells("Number of Points").Value) Then
                        Dim nump As Integer
                        nump = xRow.Cells("Number of Points").Value
                        If nump < 2 Then nump = 2
                        If nump > 100 Then nump = 100
                        .ProductionModel.AdjTable.NumberOfAdjustablePoints = nump
                    End If

                    .ProductionModel.SetIsAdjustable(xRow.Cells("Adjustable Table").Value)
                    Select Case xRow.Cells("Table Look-up By").Value
                        Case "Cumulative Oil"
                            .ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftOil)
                        Case "Cumulative Prod Gas "
                            .ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftProdGas)
                        Case "Operating Days"
                            .ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftOperatingDays)
                        Case "Cumulative Inj Gas"
                            .ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftInjectionGas)
                        Case "Cumulative Inj Water"
                            .ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftInjectionWater)
                        Case Else
                            'should be a problem here.
                            .ProductionModel.TableFromProfile.SetIndexVariable(TableIndexVariables.ftOil)
                    End Select

                    If Not .ProductionModel.TableIsAdjustable Then

                        .ProductionModel.TableFromProfile.SpecifyRunFromLongName(xRow.Cells("Name of Spectre").Value)
                        .ProductionModel.TableFromProfile.EntityName = xRow.Cells("Name of Entity").Value
                        Dim TJO As TableFromDbProfile.TableJoinOptions
                        If EnumDescriptorUtilities.TryParseEnumDescription(Of TableFromDbProfile.TableJoinOptions)(xRow.Cells("Join of Table to History").Value, TJO) Then
                            .ProductionModel.TableFromProfile.JoinOption = TJO
                        End If
                        If .ProductionModel.TableFromProfile.JoinOption = TableFromDbProfile.TableJoinOptions.SpecifyPoints Then
                            Dim CumOil As Double
                            Dim HistoricalCumOil As Double
                            Select Case .ProductionModel.Table.IndexVariable
                                Case TableIndexVariables.ftProdGas
                                    CumOil = ConvertFromGuiStringToFieldUnits(xRow.Cells("Table Cumulative Value").Value, PhysicalQuantityList.ftGasCumulative, 1000000000.0#, 1000000.0#)
                                    HistoricalCumOil = ConvertFromGuiStringToFieldUnits(xRow.Cells("Historical Cumulative Value").Value, PhysicalQuantityList.ftGasCumulative, 1000000000.0#, 1000000.0#)
                                Case TableIndexVariables.ftOperatingDays
                                    CumOil = ConvertFromGuiStringToFieldUnits(xRow.Cells("Table Cumulative Value").Value, PhysicalQuantityList.ftOther)
                                    HistoricalCumOil = ConvertFromGuiStringToFieldUnits(xRow.Cells("Historical Cumulative Value").Value, PhysicalQuantityList.ftOther)
                                Case Else
                                    CumOil = ConvertFromGuiStringToFieldUnits(xRow.Cells("Table Cumulative Value").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)
                                    HistoricalCumOil = ConvertFromGuiStringToFieldUnits(xRow.Cells("Historical Cumulative Value").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)
                            End Select
                            .ProductionModel.TableFromProfile.JoinTableCumulative = CumOil
                            .ProductionModel.TableFromProfile.JoinHistoricalCumulative = HistoricalCumOil
                        End If
                    End If
                Case "Gas Decline", "Oil/gas/water Decline"
                    If xRow.Cells("Production Model").Value = "Gas Decline" Then
                        .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly
                    Else
                        .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline
                    End If
                    Dim GasCalculationType As String = xRow.Cells("Type of Gas Calculation").Value
                    If GasCalculationType = "Gas-rate decline" Or .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then

                        .ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.DeclineModel

                        With .ProductionModel.GasDeclineModel
                            Select Case xRow.Cells("Gas-rate Decline Curve Type").Value
                                Case "Exponential"
                                    .Equation = DeclineModel.DeclineEquation.ftExponential
                                Case "Hyperbolic"
                                    .Equation = DeclineModel.DeclineEquation.ftHyperbolic
                                    .bh = Val(xRow.Cells("Gas-rate b").Value)
                                Case "Harmonic"
                                    .Equation = DeclineModel.DeclineEquation.ftHarmonic
                                Case "C-curve"
                                    .Equation = DeclineModel.DeclineEquation.ftCcurve
                                    .ac = Val(xRow.Cells("Gas-rate a").Value)
                                    .bc = Val(xRow.Cells("Gas-rate b").Value)
                            End Select

                            If Not Me.ParentModel.UserInputsDeclineRateNotUR Then .TechnicalUR = ConvertFromGuiStringToFieldUnits(xRow.Cells("Gas-rate Gas Ultimate Recovery").Value, PhysicalQuantityList.ftGasCumulative, 1000000000.0#, 1000000.0#)

                            If xRow.Cells("Cum. Gas at Decline Plateau Start").Value = "" Then
                                .UsePlateau = False
                            Else
                                .UsePlateau = True
                                .CumHydrocarbonAtPlateauStart = ConvertFromGuiStringToFieldUnits(xRow.Cells("Cum. Gas at Decline Plateau Start").Value, PhysicalQuantityList.ftGasCumulative, 1000000000.0#, 1000000.0#)
                            End If
                            .CumHydrocarbonAtPlateauEnd = ConvertFromGuiStringToFieldUnits(xRow.Cells("Cum. Gas at Decline Plateau End").Value, PhysicalQuantityList.ftGasCumulative, 1000000000.0#, 1000000.0#)

                            Select Case xRow.Cells("Gas-rate Start Option").Value
                                Case "Honor last prior historical"
                                    .PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                                Case "Honor last prior well-test"
                                    .PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
                                Case Else
                                    .PredictionStartOption = ParameterSpecification.UserSpecified

                                    If .ParentModel.DeclineFitOption = ProductionModel.DeclineFitOptions.ManualFit Then
                                        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                                            .Item(False) = ConvertFromGuiStringToFieldUnits(xRow.Cells(m_DeclineInitialGasRateText).Value, PhysicalQuantityList.ftGasRate, 1000.0#, 1.0#)
                                        Else
                                            .SetPlateau_dQ_dX_with_dQ_dX_And_CumHC(ConvertFromGuiStringToFieldUnits(xRow.Cells(m_DeclineInitialGasRateText).Value, PhysicalQuantityList.ftGasRate, 1000.0#, 1.0#), xWell.CumProdGasAtPredStart())
                                        End If
                                    End If
                            End Select

                            If ParentModel.UserInputsDeclineRateNotUR Then
                                Dim d_OP As Double = ConvertFromGuiStringToFieldUnits(xRow.Cells(m_Decline_d_GasRateText).Value, PhysicalQuantityList.ftOther) / 365.25
                                Dim CumHC_OP As Double
                                Dim dQ_dX_OP As Double
                                If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                                    CumHC_OP = .CumHydrocarbonAtPlateauEnd
                                    dQ_dX_OP = .dQ_dX_OnPlateau
                                Else
                                    CumHC_OP = .CumHydrocarbonAtPredictionStart
                                    .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPredictionStart)
                                    dQ_dX_OP = .dQ_dX
                                End If
                                Dim CumAt_PredStartOptionHonoured As Double
                                CumAt_PredStartOptionHonoured = CumHC_OP
                                If .PredictionStartOption <> ParameterSpecification.UserSpecified Then
                                    dQ_dX_OP = .dQ_dXatPointThatPredictionStartHonours
                                    CumAt_PredStartOptionHonoured = .CumHydrocarbonAtPointThatPredictionStartHonours
                                End If
                                .SetParametersFrom_D_and_dQ_dX(d_OP, CumHC_OP, dQ_dX_OP, CumAt_PredStartOptionHonoured)
                            End If

                            If xWell.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then

                                .Cgr_Terminal = 0.001 * ConvertFromGuiStringToFieldUnits(xRow.Cells("Terminal CGR").Value, PhysicalQuantityList.ftCGR)
                                .Wgr_Terminal = 0.001 * ConvertFromGuiStringToFieldUnits(xRow.Cells("Terminal WGR").Value, PhysicalQuantityList.ftCGR)
                                Select Case xRow.Cells("CGR/WGR Start Option").Value
                                    Case "Honor last prior historical"
                                        .Item(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical
                                    Case "Honor last prior well-test"
                                        .Item(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest
                                    Case Else
                                        .PredictionStartOption = ParameterSpecification.UserSpecified
                                        .Cgr_AtChosenStart = 0.001 * ConvertFromGuiStringToFieldUnits(xRow.Cells(m_DeclineInitialCgrText).Value, PhysicalQuantityList.ftCGR)
                                        .Wgr_AtChosenStart = 0.001 * ConvertFromGuiStringToFieldUnits(xRow.Cells(m_DeclineInitialWgrText).Value, PhysicalQuantityList.ftCGR)
                                End Select
                            End If

                        End With
                    ElseIf GasCalculationType = "FGLR trend" Then

                        .ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.FglrTrend

                        With .ProductionModel.FGLRmodel
                            .InitialFGLR = ConvertFromGuiStringToFieldUnits(xRow.Cells("Initial free-gas / liquid ratio").Value, PhysicalQuantityList.ftGOR)
                            .EquilibriumFGLR = ConvertFromGuiStringToFieldUnits(xRow.Cells("Equilibrium free-gas / liquid ratio").Value, PhysicalQuantityList.ftGOR)
                            .GasBreakThroughHalfLife = ConvertFromGuiStringToFieldUnits(xRow.Cells("Gas breakthrough").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)

                        End With
                    End If

                    With .ProductionModel.OilWaterDeclineModel

                        Dim IndependentRateAndCutDecline As Boolean
                        Dim CutDeclineWithTrend As Boolean
                        Dim RateDeclineWithTrend As Boolean
                        Select Case xRow.Cells("Decline Liquid Calculation").Value
                            Case indepRateAndCutString
                                .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines
                                IndependentRateAndCutDecline = True
                                CutDeclineWithTrend = True
                            Case cutDeclineString
                                .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.CutDeclineWithLiquidTrend
                                CutDeclineWithTrend = True
                                RateDeclineWithTrend = True
                            Case rateDeclineString
                                .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend
                                IndependentRateAndCutDecline = True
                                RateDeclineWithTrend = True
                        End Select

                        Dim RateBCurveType As String
                        Dim RateNewUR As Double
                        Dim RateDeclineStartOption As String
                        Dim CumAtPredStartHonoured As Double
                        Dim xRateDecline As DeclineModel_Rate
                        If IndependentRateAndCutDecline Then

                            RateBCurveType = xRow.Cells("Oil-rate Decline Curve Type").Value
                            Select Case RateBCurveType
                                Case "Exponential"
                                    .RateModel.Equation = DeclineModel.DeclineEquation.ftExponential
                                Case "Hyperbolic"
                                    .RateModel.Equation = DeclineModel.DeclineEquation.ftHyperbolic
                                    .RateModel.bh = Val(xRow.Cells("Oil-rate b").Value)
                                Case "Harmonic"
                                    .RateModel.Equation = DeclineModel.DeclineEquation.ftHarmonic
                                Case "C-curve"
                                    .RateModel.Equation = DeclineModel.DeclineEquation.ftCcurve
                                    .RateModel.ac = Val(xRow.Cells("Oil-rate a").Value)
                                    .RateModel.bc = Val(xRow.Cells("Oil-rate b").Value)
                            End Select
                            If Not Me.ParentModel.UserInputsDeclineRateNotUR Then
                                RateNewUR = ConvertFromGuiStringToFieldUnits(xRow.Cells("Oil-rate Oil Ultimate Recovery").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)
                                .RateModel.TechnicalUR = RateNewUR
                            End If


                            If xRow.Cells("Cum. Oil at Rate Decline Plateau Start").Value = "" Then
                                .RateModel.UsePlateau = False
                            Else
                                .RateModel.UsePlateau = True
                                .RateModel.CumHydrocarbonAtPlateauStart = ConvertFromGuiStringToFieldUnits(xRow.Cells("Cum. Oil at Rate Decline Plateau Start").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)
                            End If
                            .RateModel.CumHydrocarbonAtPlateauEnd = ConvertFromGuiStringToFieldUnits(xRow.Cells("Cum. Oil at Rate Decline Plateau End").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)


                            RateDeclineStartOption = xRow.Cells("Oil-rate Start Option").Value
                            Select Case RateDeclineStartOption
                                Case "Honor last prior historical"
                                    .RateModel.PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                                Case "Honor last prior well-test"
                                    .RateModel.PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
                                Case Else
                                    .RateModel.PredictionStartOption = ParameterSpecification.UserSpecified
                                    'Note - for rate declines we need to enter the rate and the cumulative at the start of the decline (ie after the plateau if the plateau > 0)
                                    If .ParentModel.DeclineFitOption = ProductionModel.DeclineFitOptions.ManualFit Then
                                        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                                            .RateModel.Item(False) = ConvertFromGuiStringToFieldUnits(xRow.Cells(m_DeclineInitialOilRateText).Value, PhysicalQuantityList.ftLiquidRate)
                                        Else
                                            .RateModel.SetPlateau_dQ_dX_with_dQ_dX_And_CumHC(ConvertFromGuiStringToFieldUnits(xRow.Cells(m_DeclineInitialOilRateText).Value, PhysicalQuantityList.ftLiquidRate), xWell.Well.CumOilAtPredStart)
                                        End If
                                    End If
                            End Select
                            If ParentModel.UserInputsDeclineRateNotUR Then
                                Dim d_OP As Double = ConvertFromGuiStringToFieldUnits(xRow.Cells(m_Decline_d_OilRateText).Value, PhysicalQuantityList.ftOther) / 365.25
                                Dim CumHC_OP As Double
                                Dim dQ_dX_OP As Double
                                xRateDecline = .RateModel
                                With xRateDecline
                                    If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                                        CumHC_OP = .CumHydrocarbonAtPlateauEnd
                                        dQ_dX_OP = .dQ_dX_OnPlateau
                                    Else
                                        CumHC_OP = .CumHydrocarbonAtPredictionStart
                                        .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPredictionStart)
                                        dQ_dX_OP = .dQ_dX
                                    End If
                                    CumAtPredStartHonoured = CumHC_OP
                                    If .PredictionStartOption <> ParameterSpecification.UserSpecified Then
                                        dQ_dX_OP = .dQ_dXatPointThatPredictionStartHonours
                                        CumAtPredStartHonoured = .CumHydrocarbonAtPointThatPredictionStartHonours
                                    End If
                                    .SetParametersFrom_D_and_dQ_dX(d_OP, CumHC_OP, dQ_dX_OP, CumAtPredStartHonoured)
                                End With
                                xRateDecline = Nothing
                            End If
                        End If

                        Dim OilCutBCurveType As String

                        Dim CutNewUR As Double
                        Dim CutDeclineStartOption As String
                        Dim xCutDecline As DeclineModel_Cut
                        If CutDeclineWithTrend Then

                            OilCutBCurveType = xRow.Cells("Oil-cut Decline Curve Type").Value
                            Select Case OilCutBCurveType
                                Case "Exponential"
                                    .CutModel.Equation = DeclineModel.DeclineEquation.ftExponential
                                Case "Hyperbolic"
                                    .CutModel.Equation = DeclineModel.DeclineEquation.ftHyperbolic
                                    .CutModel.bh = Val(xRow.Cells("Oil-cut b").Value)
                                Case "Harmonic"
                                    .CutModel.Equation = DeclineModel.DeclineEquation.ftHarmonic
                                Case "C-curve"
                                    .CutModel.Equation = DeclineModel.DeclineEquation.ftCcurve
                                    .CutModel.ac = Val(xRow.Cells("Oil-cut a").Value)
                                    .CutModel.bc = Val(xRow.Cells("Oil-cut b").Value)
                            End Select
                            xCutDecline = .CutModel

                            If Not ParentModel.UserInputsDeclineRateNotUR Then
                                CutNewUR = ConvertFromGuiStringToFieldUnits(xRow.Cells("Oil-cut Oil Ultimate Recovery").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)
                                xCutDecline.TechnicalUR = CutNewUR
                            End If

                            If xRow.Cells("Cum. Oil at Cut Decline Plateau Start").Value = "" Then
                                xCutDecline.UsePlateau = False
                            Else
                                xCutDecline.UsePlateau = True
                                xCutDecline.CumHydrocarbonAtPlateauStart = ConvertFromGuiStringToFieldUnits(xRow.Cells("Cum. Oil at Cut Decline Plateau Start").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)
                            End If
                            xCutDecline.CumHydrocarbonAtPlateauEnd = ConvertFromGuiStringToFieldUnits(xRow.Cells("Cum. Oil at Cut Decline Plateau End").Value, PhysicalQuantityList.ftLiquidCumulative, 1000000.0#, 1000000.0#)

                            CutDeclineStartOption = xRow.Cells("Water-cut Start Option").Value
                            Select Case CutDeclineStartOption
                                Case "Honor last prior historical"
                                    xCutDecline.PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                                Case "Honor last prior well-test"
                                    xCutDecline.PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
                                Case Else

                                    xCutDecline.PredictionStartOption = ParameterSpecification.UserSpecified
                                    If xCutDecline.ParentModel.DeclineFitOption = ProductionModel.DeclineFitOptions.ManualFit Then
                                        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                                            xCutDecline.HydrocarbonCutOnPlateau = 1.0# - Val(xRow.Cells(m_DeclineInitialWcText).Value)
                                        Else
                                            xCutDecline.SetPlateau_dQ_dX_with_dQ_dX_And_CumHC(1.0# - Val(xRow.Cells(m_DeclineInitialWcText).Value), xWell.Well.CumOilAtPredStart)
                                        End If
                                    End If
                            End Select
                            If ParentModel.UserInputsDeclineRateNotUR Then
                                Dim d_OP As Double = ConvertFromGuiStringToFieldUnits(xRow.Cells(m_Decline_d_OilCutText).Value, PhysicalQuantityList.ftInverseLiquid, 1.0E-06, 1.0E-06)
                                Dim CumHC_OP As Double
                                Dim dQ_dX_OP As Double
                                With xCutDecline
                                    If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                                        CumHC_OP = .CumHydrocarbonAtPlateauEnd
                                        dQ_dX_OP = .dQ_dX_OnPlateau
                                    Else
                                        CumHC_OP = .CumHydrocarbonAtPredictionStart
                                        .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPredictionStart)
                                        dQ_dX_OP = .dQ_dX
                                    End If
                                    CumAtPredStartHonoured = CumHC_OP
                                    If .PredictionStartOption <> ParameterSpecification.UserSpecified Then
                                        dQ_dX_OP = .dQ_dXatPointThatPredictionStartHonours
                                        CumAtPredStartHonoured = .CumHydrocarbonAtPointThatPredictionStartHonours
                                    End If
                                    .SetParametersFrom_D_and_dQ_dX(d_OP, CumHC_OP, dQ_dX_OP, CumAtPredStartHonoured)
                                End With
                            End If
                            xCutDecline = Nothing
                        End If


                        If RateDeclineWithTrend Then
                            .LiquidRate_Terminal = ConvertFromGuiStringToFieldUnits(xRow.Cells("Terminal Liquid-rate").Value, PhysicalQuantityList.ftLiquidRate)
                            Dim LiquidDeclineStartOption As String
                            LiquidDeclineStartOption = xRow.Cells("Liquid-rate Start Option").Value
                            Select Case LiquidDeclineStartOption
                                Case "Honor last prior historical"
                                    .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical
                                Case "Honor last prior well-test"
                                    .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest
                                Case Else
                                    .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified
                                    .LiquidRate_AtChosenStart = ConvertFromGuiStringToFieldUnits(xRow.Cells(m_DeclineInitialLiquidRateText).Value, PhysicalQuantityList.ftLiquidRate)
                            End Select
                        End If
                    End With                         'With .ProductionModel.OilWaterDeclineModel

                    If GasCalculationType = "GOR trend" Then
                        .ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.GorTrend

                        With .ProductionModel.OilWaterDeclineModel

                            .Gor_Terminal = ConvertFromGuiStringToFieldUnits(xRow.Cells("Terminal GOR").Value, PhysicalQuantityList.ftGOR)

                            Dim GorDeclineStartOption As String
                            GorDeclineStartOption = xRow.Cells("GOR Start Option").Value
                            Select Case GorDeclineStartOption
                                Case "Honor last prior historical"
                                    .Item(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical
                                Case "Honor last prior well-test"
                                    .Item(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest
                                Case Else
                                    .Item(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified
                                    .Gor_AtChosenStart = ConvertFromGuiStringToFieldUnits(xRow.Cells(m_GorTrendInitialText).Value, PhysicalQuantityList.ftGOR)
                            End Select
                        End With
                    End If
            End Select

            Select Case xRow.Cells("Reservoir-Well Datum Shift Option").Value
                Case "Honor last prior historical"
                    .ResWellDatumShiftOption = ParameterSpecification.HonorLastPriorHistorical
                Case "Honor last prior well-test"
                    .ResWellDatumShiftOption = ParameterSpecification.HonorLastPriorWellTest
                Case Else
                    .ResWellDatumShiftOption = ParameterSpecification.UserSpecified
            End Select
            .ReservoirWellDatumShift = ConvertFromGuiStringToFieldUnits(xRow.Cells("Reservoir-Well Datum Shift").Value, PhysicalQuantityList.ftPressure)

            If xRow.Cells("Inflow Equation").Value = "Linear/Vogel" Then
                .InflowEquation = WellProperties.InflowEquationTypes.Linear
            Else
                .InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure
            End If

            Select Case xRow.Cells("Local Reservoir Pressure Option").Value
                Case "From Reservoir"
                    .LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromReservoir
                Case "From Well Table BHP"
                    .LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromWellTableBhp
                Case "From Well Table THP"
                    .LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromWellTableThp
                Case Else
                    Throw New FUTUREException("Unexpected value ('" & xRow.Cells("Local Reservoir Pressure Option").Value & "') for well Local Reservoir Pressure option.Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
            End Select

            If Trim(xRow.Cells("Productivity Index").Value) <> "" Then
                If .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Or xWell.Well.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                    .InitialLiquidPI = ConvertFromGuiStringToFieldUnits(xRow.Cells("Productivity Index").Value, PhysicalQuantityList.ftGasProdIndex)
                Else
                    .InitialLiquidPI = ConvertFromGuiStringToFieldUnits(xRow.Cells("Productivity Index").Value, PhysicalQuantityList.ftLiquidProdIndex)
                End If
            Else
                .InitialLiquidPI = 1.0E+20
            End If
            .GPP_A = ConvertFromGuiStringToFieldUnits(xRow.Cells("Pseudo-pressure A").Value, PhysicalQuantityList.ftGpp_A)
            .GPP_F = ConvertFromGuiStringToFieldUnits(xRow.Cells("Pseudo-pressure F").Value, PhysicalQuantityList.ftGpp_F)

            .ProductionModel.TableFromProfile.HonourShutInPeriods = xRow.Cells("Honor Table Shut-In Periods").Value
            .RateMultiplier = TextToNumericVar(xRow.Cells("Rates Multiplier").Value, , 1.0#) 'Note- could make more robust by turning text to lowercase.
            .ReservesMultiplier = TextToNumericVar(xRow.Cells("Reserves Multiplier").Value, , 1.0#)
            .ValueMultiplier = TextToNumericVar(xRow.Cells("Value Multiplier").Value, , 1.0#)

            Dim TonneToMetricTonneFactor As Double = 1.0 / ParentModel.UdfGasWeightFieldToMetricConversionMultiplier
            .UdfOilWeight = ConvertFromGuiStringToFieldUnits(xRow.Cells(UdfOilWeightColumnName).Value, ParentModel.UdfLiquidWeightPhysicalQuantity)
            .UdfWaterWeight = ConvertFromGuiStringToFieldUnits(xRow.Cells(UdfWaterWeightColumnName).Value, ParentModel.UdfLiquidWeightPhysicalQuantity)
            .UdfProdGasWeight = ConvertFromGuiStringToFieldUnits(xRow.Cells(UdfProducedGasWeightColumnName).Value, ParentModel.UdfGasWeightPhysicalQuantity, TonneToMetricTonneFactor)
            .UdfLiftGasWeight = ConvertFromGuiStringToFieldUnits(xRow.Cells(UdfLiftGasWeightColumnName).Value, ParentModel.UdfGasWeightPhysicalQuantity, TonneToMetricTonneFactor)

            .OilConstraint = ConvertFromGuiStringToFieldUnits(xRow.Cells("Max Oil Rate").Value, PhysicalQuantityList.ftLiquidRate)
            .WaterConstraint = ConvertFromGuiStringToFieldUnits(xRow.Cells("Max Water Rate").Value, PhysicalQuantityList.ftLiquidRate)
            .LiquidConstraint = ConvertFromGuiStringToFieldUnits(xRow.Cells("Max Liquid Rate").Value, PhysicalQuantityList.ftLiquidRate)
            .TotalGasConstraint = ConvertFromGuiStringToFieldUnits(xRow.Cells("Max Total Gas Rate").Value, PhysicalQuantityList.ftGasRate, 1000.0#, 1.0#)
            .LiftGasConstraint = ConvertFromGuiStringToFieldUnits(xRow.Cells("Max LiftGas Rate").Value, PhysicalQuantityList.ftGasRate, 1000.0#, 1.0#)
            .ProdGasConstraint = ConvertFromGuiStringToFieldUnits(xRow.Cells("Max Produced Gas Rate").Value, PhysicalQuantityList.ftGasRate, 1000.0#, 1.0#)
            .TGLRConstraint = ConvertFromGuiStringToFieldUnits(xRow.Cells("GasLift target Gas:Liquid ratio").Value, PhysicalQuantityList.ftGOR)

            .TGLRonlyBelowMaxLiftGas = CBool(xRow.Cells("TGLR only below Max LiftGas").Value)

            With DirectCast(xWell, WellProperties).TopChoke
                .AbandonmentOilRate = ConvertFromGuiStringToFieldUnits(xRow.Cells("Abandonment Oil Rate").Value, PhysicalQuantityList.ftLiquidRate)
                .AbandonmentGasRate = ConvertFromGuiStringToFieldUnits(xRow.Cells("Abandonment Gas Rate").Value, PhysicalQuantityList.ftGasRate, 1000.0#, 1.0#)
                .AbandonmentWaterCut = TextToNumericVar(xRow.Cells("Abandonment Water-cut").Value)
                .AbandonmentPGOR = ConvertFromGuiStringToFieldUnits(xRow.Cells("Abandonment GOR").Value, PhysicalQuantityList.ftGOR)
            End With


            With xWell
                .PowerUsedConstant = ConvertFromGuiStringToFieldUnits(xRow.Cells("Power used base load").Value, PhysicalQuantityList.ftOther)

                .PowerUsedPerFluid.Oil = ConvertFromGuiStringToFieldUnits(xRow.Cells("Power used for Oil").Value, PhysicalQuantityList.ftInverseLiquid)
                .PowerUsedPerFluid.Water = ConvertFromGuiStringToFieldUnits(xRow.Cells("Power used for Water").Value, PhysicalQuantityList.ftInverseLiquid)
                .PowerUsedPerFluid.TotalGas = ConvertFromGuiStringToFieldUnits(xRow.Cells("Power used for Total Gas").Value, PhysicalQuantityList.ftInverseGas)
                .PowerUsedPerFluid.LiftGas = ConvertFromGuiStringToFieldUnits(xRow.Cells("Power used for Lift Gas").Value, PhysicalQuantityList.ftInverseGas)
                .PowerUsedPerFluid.InjectionWater = ConvertFromGuiStringToFieldUnits(xRow.Cells("Power used for Injection Water").Value, PhysicalQuantityList.ftInverseLiquid)
                .PowerUsedPerFluid.InjectionGas = ConvertFromGuiStringToFieldUnits(xRow.Cells("Power used for Injection Gas").Value, PhysicalQuantityList.ftInverseGas)
            End With


            If Not .ProductionModel.OilWaterDeclineModel Is Nothing AndAlso .ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR <= .ProductionModel.OilWaterDeclineModel.CutModel.CumHydrocarbonAtPredictionStart Then
                'This bizarre error may have occured in an older version (if the cut UR is < cumulative oil at start). In any case we make the 
                'adjustment in order to avoid exceptions being thrown.
                .ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR = .ProductionModel.OilWaterDeclineModel.CutModel.CumHydrocarbonAtPredictionStart + 1
            End If

            If Not .ProductionModel.OilWaterDeclineModel Is Nothing AndAlso .ProductionModel.OilWaterDeclineModel.CutModel.ParentOilWaterDeclineModel.RateModel.TechnicalUR <= .ProductionModel.OilWaterDeclineModel.CutModel.CumHydrocarbonAtPredictionStart Then
                'This bizarre error may have occured in an older version (if the Ultimate Recovery of the Rate decline is < cumulative oil at COD(Start) - as the choice of UR is arbitrary until Decline URs are enabled from the GUI and from this GUI table. In any case we make the 
                'adjustment in order to avoid exceptions being thrown.
                .ProductionModel.OilWaterDeclineModel.CutModel.ParentOilWaterDeclineModel.RateModel.TechnicalUR = .ProductionModel.OilWaterDeclineModel.CutModel.CumHydrocarbonAtPredictionStart + 1
            End If
            If Not .ProductionModel.GasDeclineModel Is Nothing AndAlso .ProductionModel.GasDeclineModel.TechnicalUR <= .ProductionModel.GasDeclineModel.CumHydrocarbonAtPredictionStart Then
                'This bizarre error may have occured in an older version (if the cut UR is < cumulative oil at start). In any case we make the 
                'adjustment in order to avoid exceptions being thrown.
                .ProductionModel.GasDeclineModel.TechnicalUR = .ProductionModel.GasDeclineModel.CumHydrocarbonAtPredictionStart + 1
            End If

            .ProductionModel.EnsureSuitableForNetwork()
            .ProductionModel.AutoFitDeclinesNowIfNecessary()
            .RequireReCalculationOfOilAndGasUrLimits()
        End With
    End Sub

    Public Overrides Function PopulateRows() As Integer
        'Pre-read historical profiles if a historical run exists.
        'This is for efficiency - to ensure that the profiles are already in memory when they're
        'read to populate dropdown lists, rather than reading profiles ON DEMAND when
        'the dropdowns are populated.

        Dim xWell As Well
        For Each xWell In EntitiesCollection
            Dim ProfileDummy As DatabaseProductionProfile = xWell.HistoricalProductionProfile
        Next xWell


        Return MyBase.PopulateRows()

    End Function

    Private Sub DeclineOptionsButton_Click(sender As Object, e As EventArgs) Handles DeclineOptionsButton.Click
        Try
            Dim NewOptionsForm As New TableEditWellDeclineOptionsForm()
            If ParentModel.UserInputsDeclineRateNotUR Then
                NewOptionsForm.EnterDeclineRateRadioButton.Checked = True
            Else
                NewOptionsForm.EnterUrRadioButton.Checked = True
            End If
            If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                NewOptionsForm.EnterOnPlateauRadioButton.Checked = True
            Else
                NewOptionsForm.EnterPredictionStartRadioButton.Checked = True
            End If

            If NewOptionsForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim NeedToUpdateTable As Boolean
                If ParentModel.UserInputsDeclineRateNotUR <> NewOptionsForm.EnterDeclineRateRadioButton.Checked Or MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart <> NewOptionsForm.EnterOnPlateauRadioButton.Checked Then
                    NeedToUpdateTable = True
                End If
                If NeedToUpdateTable Then
                    WriteTableToEntity()
                    ParentModel.UserInputsDeclineRateNotUR = NewOptionsForm.EnterDeclineRateRadioButton.Checked
                    MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart = NewOptionsForm.EnterOnPlateauRadioButton.Checked
                    DGVEditTable.Rows.Clear()
                    DGVEditTable.Columns.Clear()
                    CreateTableSpecificColumns()
                    SetupTable()
                    PopulateRows()

                End If


            End If


            NewOptionsForm.Dispose()
        Catch Excep As Exception
            ErrorsFromGUI(True, Excep)
        End Try
    End Sub
End Class
