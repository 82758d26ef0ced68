' Defines the abstract base for a production or injection table attached to a ProductionModel.
' Derived classes supply rates, ratios, cumulatives, derivatives with respect to the index
' variable, and the index bounds. This base chooses which quantity serves as the index, holds the
' current index value and converts between index values and forecast dates. A date becomes an
' OADate, then operating days since prediction start (via Parent), then an index value; the
' reverse goes index to operating days, to calendar days through well uptime, to an OADate. The
' parameterless derivative and cumulative overloads evaluate at ValueOfIndexVariable, so set that
' on the calling thread first.
Option Strict On
Option Explicit On

Public MustInherit Class TableModel
    Private m_Parent As ProductionModel
    Friend m_IndexVariable As TableIndexVariables = TableIndexVariables.ftOil
''' <summary>
''' Thread-local, so each thread keeps its own current index value; a thread that never set it reads
''' 0.
''' </summary>
Private m_ValueOfIndexVariable As New Threading.ThreadLocal(Of Double)
Private m_FluidProductionRate As Double
Private m_Uptime As Double = 1

Public Enum TableStartOptions
<System.ComponentModel.Description("Beginning of Table")> BeginningOfTable
<System.ComponentModel.Description("Cumulative at Prediction Start")> RunStartCumulatives
<System.ComponentModel.Description("Date of Start of Prediction")> RunStartDate
<System.ComponentModel.Description("At Cumulative Value")> ValueGiven
<System.ComponentModel.Description("Standard method")> CumSinceBeginningOfTable
End Enum

Friend Const OilIndexText As String = "Cumulative Oil"
Friend Const PGasIndexText As String = "Cumulative Prod Gas "
Friend Const OpDaysIndexText As String = "Operating Days"
Friend Const InjGasIndexText As String = "Cumulative Inj Gas"
Friend Const InjWaterIndexText As String = "Cumulative Inj Water"
Public MustOverride Function InjGasRateFromInjGasCumulative(ByVal CumulativeInjectionGas As Double) As Double
Friend MustOverride Function InjWaterRateFromInjWaterCumulative(ByVal CumulativeInjectionWater As Double) As Double
Friend MustOverride Function OilRateFromOilCumulative(ByVal CumulativeOil As Double) As Double
Friend MustOverride Function LiquidRateFromCumulativeOil(ByVal CumulativeOil As Double) As Double
Public MustOverride Function ProdGasRateFromProdGasCumulative(ByVal CumulativeProdGas As Double) As Double
Public MustOverride Sub CopySettingsTo(ByVal AnotherTableModel As TableModel)
Public MustOverride Function IndexVariableFromOperatingDaysSincePredStart(ByVal OperatingDays As Double) As Double
Friend MustOverride Function OperatingDaysSincePredictionStartFromIndexVariable(ByVal ValueOfIndexVariable As Double) As Double
Public MustOverride ReadOnly Property IsAdjustable() As Boolean
Private _TableTGLR As Double
Friend Property TableTGLR() As Double
Get
Return _TableTGLR
End Get
Set(ByVal value As Double)
_TableTGLR = value
End Set
End Property
Public MustOverride ReadOnly Property NotProperlySpecified() As Boolean
Public MustOverride ReadOnly Property StartValue() As Double
Public MustOverride ReadOnly Property NoDataAvailable() As Boolean
Friend MustOverride Function GasRateFromOADate(ByVal OADate As Double) As Double
Friend MustOverride Function InjectionGasRateFromOADate(ByVal OADate As Double) As Double
Friend MustOverride Function OilRateFromOADate(ByVal OADate As Double) As Double
Friend MustOverride Function WaterRateFromOADate(ByVal OADate As Double) As Double
Friend MustOverride Function InjectionWaterRateFromOADate(ByVal OADate As Double) As Double
Friend MustOverride Function LiquidRateFromOADate(ByVal OADate As Double) As Double
Friend MustOverride Function PGORFromCumulativeOil(ByVal CumulativeOil As Double) As Double
Friend MustOverride Function FGLRfromCumLiquid(ByVal CumulativeLiquid As Double) As Double
Friend MustOverride Function WaterCutFromCumulative(ByVal CumulativeOil As Double) As Double
Friend MustOverride Function CgrFromCumulativeProdGas(ByVal CumulativePGas As Double) As Double
Friend MustOverride Function WgrFromCumulativeProdGas(ByVal CumulativePGas As Double) As Double
Friend MustOverride ReadOnly Property CumInjGasLowerBound() As Double
Friend MustOverride ReadOnly Property CumInjGasUpperBound() As Double
Friend MustOverride ReadOnly Property CumInjWaterLowerBound() As Double
Friend MustOverride ReadOnly Property CumInjWaterUpperBound() As Double
Friend MustOverride ReadOnly Property CumLiquidLowerBound() As Double
Friend MustOverride ReadOnly Property CumLiquidUpperBound() As Double
Friend MustOverride ReadOnly Property CumProdGasLowerBound() As Double
Friend MustOverride ReadOnly Property CumProdGasUpperBound() As Double
Friend MustOverride ReadOnly Property CumOilLowerBound() As Double
Friend MustOverride ReadOnly Property CumOilUpperBound() As Double
Friend MustOverride ReadOnly Property OADateLowerBound() As Double
Public MustOverride ReadOnly Property IndexVariableLowerBound() As Double
Public MustOverride ReadOnly Property IndexVariableUpperBound() As Double
Friend MustOverride Function dOil_dx(ByVal ValOfIndexVariable As Double) As Double
Friend MustOverride Function dTotalGas_dx(ByVal ValOfIndexVariable As Double) As Double
Friend MustOverride Function dLiftGas_dx(ByVal ValOfIndexVariable As Double) As Double
Friend MustOverride Function dWater_dx(ByVal ValOfIndexVariable As Double) As Double
Friend MustOverride Function dOpDays_dx(ByVal ValOfIndexVariable As Double) As Double
Public MustOverride Function CumulativeProdGas(ByVal ValOfIndexVariable As Double) As Double
Public MustOverride Function CumulativeOil(ByVal ValOfIndexVariable As Double) As Double
Public MustOverride Function CumulativeLiquid(ByVal ValOfIndexVariable As Double) As Double
Friend ReadOnly Property IsAtEndOfTable() As Boolean
Get
' The end test uses a relative tolerance so round-off cannot leave the table just short of its
' end: with an upper bound of 1000, any index at or above 999.99999999 counts as the end. A table
' with no data is always at its end.
If (NoDataAvailable) OrElse (ValueOfIndexVariable >= IndexVariableUpperBound * 0.99999999999) Then Return True
Return False
End Get
End Property
Public ReadOnly Property LinearInterpolationInLiquidRate() As Boolean
Get
' Without a parent the model setting cannot be reached, so linear interpolation in liquid rate is
' treated as off.
If Parent Is Nothing Then Return False 'if ever a problem, return false.
Return Parent.ParentMsEntity.ParentModel.AdjTableLinearInterpolationInLiquid
End Get
End Property

Public Sub New(ByVal ParentModel As ProductionModel)
m_Parent = ParentModel
End Sub
Public ReadOnly Property Parent() As ProductionModel
Get
Return m_Parent
End Get
End Property
Public Property ValueOfIndexVariable() As Double
Get
Dim ValueOfIndex As Double = m_ValueOfIndexVariable.Value
' For date-indexed tables the stored value is ignored while a forecast run exists, and the index
' is rebuilt from the run: StartValue 100 and a current time step starting 30 days after the run
' start date give 130. With no run, the thread-local value is returned.
If IndexVariable = TableIndexVariables.ftOADate Then
	'This should be time at current time step
	Dim CurrentRun As ForecastRun = Parent.ParentMsEntity.ParentModel.MeAsForecastRun
	If CurrentRun IsNot Nothing Then ValueOfIndex = StartValue + (CurrentRun.Date_StartOfCurrentTimeStep - CurrentRun.StartDate).TotalDays
End If

Return ValueOfIndex
End Get
Set(ByVal Value As Double)
m_ValueOfIndexVariable.Value = Value
End Set
End Property

Friend ReadOnly Property IndexVariable() As TableIndexVariables
Get
' Rules apply in order. A non-adjustable table on an incremental-profile well is indexed by
' operating days. Otherwise water and gas injection networks force their injected cumulative, and
' production networks force cumulative oil for adjustable tables. Only non-adjustable production
' tables and other network types use m_IndexVariable.
If Not IsAdjustable AndAlso TypeOf Parent.ParentMsEntity Is Well AndAlso DirectCast(Parent.ParentMsEntity, Well).IsIncrementalProfile Then
	Return TableIndexVariables.ftOperatingDays
End If
Select Case Parent.NetworkType
	Case Network.NetworkTypeList.ftProduction
		If IsAdjustable Then Return TableIndexVariables.ftOil
		Return m_IndexVariable 'Index variable can be accessed in the derived classes
	Case Network.NetworkTypeList.ftWaterInjection
		Return TableIndexVariables.ftInjectionWater
	Case Network.NetworkTypeList.ftGasInjection
		Return TableIndexVariables.ftInjectionGas
End Select
Return m_IndexVariable
End Get
End Property

Public Property FluidProductionRate() As Double
Get
Return m_FluidProductionRate
End Get
Set(ByVal Value As Double)
m_FluidProductionRate = Value
End Set
End Property
''' <summary>
''' Only the parent link is dropped; after this, members that dereference Parent (IndexVariable, the
''' date conversions, the parameter strings) must not be called.
''' </summary>
Friend Overridable Sub Delete()
m_Parent = Nothing
End Sub
Public Function TableIndexVariableFromForecastDate(ByVal ForecastDate As DateTime) As Double
Return IndexVariableFromForecastOADate(ForecastDate.ToOADate)
End Function
Public Function IndexVariableFromForecastOADate(ByVal ForecastOADate As Double) As Double
' Parent turns the calendar date into operating days since prediction start, and the derived class
' maps those days onto its own index.
Return IndexVariableFromOperatingDaysSincePredStart(Parent.OperatingDaysSincePredictionStart(ForecastOADate))
End Function

Public Function ForecastDateFromTableIndexVariable(ByVal ValueOfIndexVariable As Double) As Date
Dim ForecastOADate As Double = ForecastOADateFromTableIndexVariable(ValueOfIndexVariable)
' Only OADates strictly between 0 and 2958465 are converted. Negative values give
' DateTime.MinValue; anything else, including exactly 0, falls to the last branch and gives
' DateTime.MaxValue.
If ForecastOADate < 2958465.0# And ForecastOADate > 0 Then
Return DateTime.FromOADate(ForecastOADate)
ElseIf ForecastOADate < 0 Then
Return DateTime.MinValue 'This will bug the code if used
Else 'ForecastOADate > 2958465.0# : bad table values
Return DateTime.MaxValue
End If
End Function
Public Function ForecastOADateFromTableIndexVariable(ByVal ValueOfIndexVariable As Double) As Double
Dim OperatingDaysSinceForecastStart As Double = OperatingDaysSincePredictionStartFromIndexVariable(ValueOfIndexVariable)
'Correct for uptime for wells
Dim OperatingDaysSinceCalendarStart As Double
Dim thisCAO As EntityInScenario = Parent.ParentAsScenarioEntity
Dim ModelStartDate As DateTime = thisCAO.ModelEntity.ParentModel.StartDate
' For wells, the anchor moves to the termination date when that is later than the model start.
' Operating days are stretched into calendar days by dividing by uptime: 90 operating days at
' uptime 0.9 give 100 calendar days. An uptime of zero or below leaves the days unchanged, which
' avoids dividing by zero.
If TypeOf thisCAO Is WellProperties Then
Dim thisWell As WellProperties = DirectCast(thisCAO, WellProperties)
Dim WellTerminationDate As DateTime = thisWell.TerminationDate
If WellTerminationDate > ModelStartDate Then
	ModelStartDate = WellTerminationDate
End If
If thisWell.Uptime > 0 Then
	OperatingDaysSinceCalendarStart = OperatingDaysSinceForecastStart / thisWell.Uptime
Else
	OperatingDaysSinceCalendarStart = OperatingDaysSinceForecastStart
End If
Else
OperatingDaysSinceCalendarStart = OperatingDaysSinceForecastStart
End If

Return ModelStartDate.ToOADate + OperatingDaysSinceCalendarStart
End Function
Friend ReadOnly Property OilParameterValuesString() As String
Get
Dim OilSB As New Text.StringBuilder
Dim UnitsText As String
Dim OilUnitFactor As Double
Dim ZZOil As String = "OIL"
' Metric models scale by a fixed factor and use metric labels; any other Units value keeps field
' units with factor 1.
If Parent.ParentMsEntity.ParentModel.Units = "Metric" Then
	UnitsText = " MM m" & ChrW(179)
	OilUnitFactor = 0.158987
Else
	UnitsText = " MMstb"
	OilUnitFactor = 1
End If

OilSB.Append("------" & ZZOil & "------")
OilSB.Append(ControlChars.Lf & "UR = ")
' The DirectCast requires the scenario entity to be a WellProperties, otherwise an
' InvalidCastException is thrown. Values are divided by one million and rounded to 4 decimals, so
' a UR of 2,500,000 with factor 1 shows as "2.5 MMstb". REMAINING subtracts cumulative oil at
' prediction start before scaling.
Dim UR As Double = DirectCast(Parent.ParentAsScenarioEntity, WellProperties).OilUR_Limit
OilSB.Append(Math.Round(OilUnitFactor * UR / 1000000, 4) & UnitsText)
OilSB.Append(ControlChars.Lf & "REMAINING = ")
OilSB.Append(Math.Round(OilUnitFactor * (UR - Parent.ParentAsSource.CumOilAtPredStart) / 1000000, 4) & UnitsText) 'Relevant for the well
Return OilSB.ToString
End Get
End Property
Friend ReadOnly Property GasParameterValuesString() As String
Get
Dim GasSB As New Text.StringBuilder
Dim UnitsText As String
Dim GasUnitFactor As Double
Dim ZZGas As String = "GAS"
If Parent.ParentMsEntity.ParentModel.Units = "Metric" Then
	UnitsText = " Bm" & ChrW(179)
	GasUnitFactor = 0.02831657936
Else
	UnitsText = " Bscf"
	GasUnitFactor = 1
End If

GasSB.Append("------" & ZZGas & "------")
GasSB.Append(ControlChars.Lf & "UR = ")
' Gas UR comes from the table's cumulative produced-gas upper bound, not from a well limit, so
' REMAINING is that bound minus cumulative produced gas at prediction start.
Dim UR As Double = CumProdGasUpperBound
GasSB.Append(Math.Round(GasUnitFactor * UR / 1000000, 4) & UnitsText)
GasSB.Append(ControlChars.Lf & "REMAINING = ")
GasSB.Append(Math.Round(GasUnitFactor * (UR - Parent.ParentAsSource.CumProdGasAtPredStart) / 1000000, 4) & UnitsText) 'Relevant for the well
Return GasSB.ToString
End Get
End Property

''' <summary>
''' A water cut of 0.3 at the given cumulative oil gives an oil cut of 0.7.
''' </summary>
Friend Function OilCutFromCumulative(ByVal CumulativeOil As Double) As Double 'no need to override as WCUTO(cumoil)=1-WCUTL = 1 -function(cumliquid)
Return 1 - WaterCutFromCumulative(CumulativeOil)
End Function

Friend Function dOil_dx() As Double
Return dOil_dx(ValueOfIndexVariable)
End Function
Friend Function dTotalGas_dx() As Double
Return dTotalGas_dx(ValueOfIndexVariable)
End Function
''' <summary>
''' Lift gas is removed so that only produced gas remains: a total-gas derivative of 5 with a
''' lift-gas derivative of 2 gives 3.
''' </summary>
Friend Function dProdGas_dx(ByVal ValOfIndexVariable As Double) As Double
Return dTotalGas_dx(ValOfIndexVariable) - dLiftGas_dx(ValOfIndexVariable)
End Function
Friend Function dProdGas_dx() As Double
Return dProdGas_dx(ValueOfIndexVariable)
End Function
Friend Function dLiftGas_dx() As Double
Return dLiftGas_dx(ValueOfIndexVariable)
End Function
Friend Function dWater_dx() As Double
Return dWater_dx(ValueOfIndexVariable)
End Function
Friend Function dOpDays_dx() As Double
Return dOpDays_dx(ValueOfIndexVariable)
End Function
Public Function CumulativeProdGas() As Double
Return CumulativeProdGas(ValueOfIndexVariable)
End Function
Public Function CumulativeOil() As Double
Return CumulativeOil(ValueOfIndexVariable)
End Function


End Class
