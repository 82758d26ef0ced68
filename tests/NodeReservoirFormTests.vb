Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' EditNodeForm and EditReservoirForm as a user fills them: the node's constraint and power boxes
''' kept through save and reopen and used by the forecast, pressures calculated on a new node and
''' its flow-pressure data listed for the FPR chart, and a reservoir's gas composition kept when
''' the form is read again before OK.
''' </summary>
<Collection("GUI")>
Public Class NodeReservoirFormTests

    ''' <summary>
    ''' A model in a new .ftrs database with a node under the head node and a new well under the
    ''' node, added as the ribbon adds them.
    ''' </summary>
    Private Shared Function NewModelWithNodeAndWell(Folder As String, ByRef NewNode As Node) As Model
        Dim M As Model = NewModelInNewDatabase(Folder, "Field N")
        NewNode = fMainForm.GUIAddNewEntity(GetType(Node), M, False)
        M.ActiveNetwork.ActiveNode = NewNode
        fMainForm.GUIAddNewEntity(GetType(Well), M, False)
        Return M
    End Function

    <Fact>
    Public Sub NodeConstraintsAreKeptThroughSaveAndCapTheWells()
        RunInProgram(
            Sub(Folder)
                Dim Manifold As Node = Nothing
                Dim M As Model = NewModelWithNodeAndWell(Folder, Manifold)
                EditInForm(Of EditNodeForm)(Manifold,
                           Sub(Form)
                               TypeIn(Form._pf1_maxrates_1, "5000")
                               TypeIn(Form._pf1_maxrates_3, "600")
                               TypeIn(Form.powerBaseLoadTextBox, "100")
                           End Sub)
                Dim Opened As Model = CloseSavingAndReopen(M)
                Dim Shown As String() = Nothing
                EditInForm(Of EditNodeForm)(Opened.NodeFoundFromName(Manifold.Name, False, True),
                           Sub(Form) Shown = {Form._pf1_maxrates_1.Text, Form._pf1_maxrates_3.Text, Form.powerBaseLoadTextBox.Text})
                Assert.Equal({"5000", "600", "100"}, Shown)

                ' The new well could give 1000 stb/day of liquid; the node takes 600 of it, and uses
                ' its base load of power.
                TestProgram.Calculate(Opened, 1)
                ' Saved again for the calculation, the opened model replaced its run.
                Assert.Equal({"Field N"}, Opened.Database.Folders("1").DbRuns.Where(Function(r) r.RunType = DatabaseRun.RunTypes.Model).Select(Function(r) r.Name))
                Dim Profile As DatabaseProductionProfile = Opened.ForecastDefinitions(0).ForecastRun.NodeFoundFromName(Manifold.Name, False, True).ReportingProfile
                Assert.Equal(600, Profile.Liquid.RatePerCalendarDay(0), 6)
                Assert.Equal(100, Profile.PowerUsed.RatePerCalendarDay(0), 6)
            End Sub)
    End Sub

    <Fact>
    Public Sub NewNodeCalculatesPressuresAndGivesFlowPressureData()
        RunInProgram(
            Sub(Folder)
                Dim NewNode As Node = Nothing
                Dim M As Model = NewModelWithNodeAndWell(Folder, NewNode)
                Dim Enabled As Boolean
                EditInForm(Of EditNodeForm)(NewNode,
                           Sub(Form)
                               Form.TabControl1.SelectedTab = Form.PressureTabPage
                               Form.CalculatePressuresCheckBox.Checked = True
                               Enabled = Form.PCalcGroupBox.Enabled
                               TypeIn(Form.BHPconstantTextBox, "50")
                           End Sub)
                Assert.True(Enabled)
                Dim Props As NodeProperties = NewNode(M.ActiveScenario)
                Assert.Equal(NodeProperties.PressureCalcTypes.Linear, Props.PressureCalcType)
                Assert.Equal(50.0, Props.BhpConstant_Fixed)

                ' Calculated into the database, the node is chosen in Results > View FPR Chart, OK:
                ' its curves open in the charts dock.
                TestProgram.Calculate(M, 1)
                AsUser(AddressOf fMainForm.ViewFPRChartToolStripButton.PerformClick,
                       Sub(f)
                           CType(f, FPRSelectionForm).EntitiesSelection.ChooseListedItems({NewNode.Name})
                           CType(f, FPRSelectionForm).OK_Button.PerformClick()
                       End Sub)
                Dim Chart = CType(fMainForm.ChartsDockPage.ActiveDockedControl, frmFutureFPRChart)
                Dim Oil = Chart.ChartsInForm.Single(Function(c) c.Parent.Text = "Oil").ListOfLegendSeries.Select(Function(l) l.ChartSeries)
                Assert.Contains(Oil, Function(s) s.Title.EndsWith("_" & NewNode.Name) AndAlso s.Count > 0)
            End Sub)
    End Sub

    <Fact>
    Public Sub ReservoirGasCompositionAndVolumesAreKeptWhenTheFormIsReadAgain()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("Field R")
                Dim R As Reservoir = M.Reservoirs(0)
                EditInForm(Of EditReservoirForm)(R,
                           Sub(Form)
                               TypeIn(Form.SpecGrav_Text, "0.7")
                               Form.CorrelationButton.PerformClick()
                               TypeIn(Form.N2_Text, "0.02")
                               TypeIn(Form._GasC_Text_0, "0.8")
                               Form.EstimatedGasCompCheck.Checked = False
                               TypeIn(Form.matbaloil, "12")
                               ' Choosing the production model afterwards has the form read the reservoir again.
                               Form.SSTab1.SelectedIndex = 0
                               Form.DeclineOptionButton.Checked = True
                           End Sub)
                Dim Props As ReservoirProperties = R(M.ActiveScenario)
                Assert.Equal(ProductionModel.ProductionModelTypes.Decline, Props.ProductionModel.ProductionModelType)
                Assert.Equal({0.7, 0.02, 0.8}, {Props.GasComposition.SpecificGravity, Props.GasComposition.N2, Props.GasComposition.C1})
                Assert.True(Props.GasComposition.C2 > 0)
                Assert.False(Props.GasCompBasedOnCorrelation)
                Assert.Equal(12000000.0, Props.MaterialBalance.STOIIP, 3)
            End Sub)
    End Sub

    <Fact>
    Public Sub TextInAReservoirBoxIsRefusedOnceAndTheOldValueKept()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("Field T")
                Dim R As Reservoir = M.Reservoirs(0)
                Dim Shown As String = Nothing
                EditInForm(Of EditReservoirForm)(R,
                           Sub(Form)
                               TypeIn(Form.CO2_Text, "0.1")
                               TypeIn(Form.CO2_Text, "abc")
                               TypeIn(Form.N2_Text, "0.02")
                               Shown = Form.CO2_Text.Text
                           End Sub, "Please enter a valid number.")
                Assert.Equal("0.1", Shown)
                Dim Props As ReservoirProperties = R(M.ActiveScenario)
                Assert.Equal({0.1, 0.02}, {Props.GasComposition.CO2, Props.GasComposition.N2})
            End Sub)
    End Sub

End Class
