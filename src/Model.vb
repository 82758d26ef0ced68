' Part of the Model class that holds model-wide state and the small conversions built on it: the
' active reservoir, network, inter-tank flow and scenario, database handles and permission rules,
' correlation settings, scenario orderings and the events raised on edits. Quantities are kept in
' field units internally, and the conversion functions map them to and from the units the GUI
' shows, selected by the Units string. Two sentinels survive the round trip unchanged: NaN (shown
' as a blank) and -999.25 (shown as "<Unchanged>"). The user-defined fluid properties turn UdfType
' into matching physical quantities, unit labels and multipliers, so callers must use them for the
' same UdfType and Units together. Setting KscfGasPerBoe also refreshes its cached reciprocal.
Option Strict On
Option Explicit On
Imports System.Collections.ObjectModel
Imports MathNet.Numerics.Interpolation
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.IO
Imports System.Collections.Specialized
Imports TeeChart
Imports System.Globalization
Imports System.Threading
Imports System.Collections.Concurrent
Imports FutureUtilities
Imports FUTUREDatabase
Imports MindFusion.Licensing
Imports OpenAI.Chat
Imports OpenAI
Imports System.ClientModel
Partial Public Class Model
    Inherits Run
    Implements IComparable

#Region "Declarations"
    ''' <summary>
    ''' 14.6959488 psi is one standard atmosphere, so this is the absolute pressure of the standard
    ''' atmosphere in field units.
    ''' </summary>
    Public Const ATMOSPHERIC_PRESSURE As Double = 14.6959488 'psia used in gw
    Friend Const STRING_FOR_NO_VALUE As String = "{EE06C4D4-3DC5-4FE2-9049-A841F683A5EF}"
    'In this file we collect together the declarations which are not confined to specific methods.

#Region "Declarations_of_model-specific_detection_variables"
    'This next one is a special condition that is raised when we are sure that no more calculations
    'should be attempted.

    'The following variable is used to restore the system to the state in which it was before FUTURE users fix issues
    Private m_cutAndRateDeclineSettingToRestore As Boolean
    Friend IsUndoingUserEdits As Boolean
    Private m_IsReadingFromDatabase As Boolean
    'this next variable records the fact that the user has been warned of a well case mismatch in calculations,
    'and the fact that it could yield incorrect results. When that warning occurs, then calculations cannot proceed
    'until it has been dealt with.
    Friend GiveWarningAboutWellCaseMismatch As Boolean
#End Region

    ''' <summary>
    ''' True until the model starts closing or is deleted.
    ''' </summary>
    Friend ReadOnly Property IsOpen As Boolean
        Get
            ' Both flags must be false for the model to count as open; either one alone closes it.
            Return Not (IsClosing OrElse IsDeleted)
        End Get
    End Property

    'In this file we collect together declarations of three kinds.
    '1. Declarations of variables which hold lists of objects of a certain type.
    'Note that we split the items in list of items of the same type into two classes: Objects of type and Objects of a type.
    'The first class consists of all those modellable entities which can be placed on the connectivity diagram. In this class
    'we find reservoirs, wells and tanks.
    '2. Declarations of variables which 'point to' an object of the type in question. In general, be having one of these pointers to a particular object this
    'implies that the use in question has selected this object, which makes that object the 'active' object of its type.
    Private m_ActiveReservoir As Reservoir
    Private m_ActiveNetwork As Network
    Private m_ActiveInterTankFlow As InterTankFlow

    'Details concerning time at which the model was created.
    'The next variables concern the spectres onto which historical data were mapped for the historical mapping display.

    'Here are the actual spectres which hold the historical rates.
    Private m_HistoricalSpectre As DatabaseRun
    Private m_WellTestSpectre As DatabaseRun
    Private m_DataTableOfAllCategoryMembers As DataTable

    'The next container holds a list of all of the payments to be made.

    'The following are new as at 29-Jul-2020

    Private m_ReservoirsContainer As ReservoirsContainer
    Public UseGUIs As Boolean


    Private m_ChangesMadeButNotSaved As Boolean
    ''' <summary>
    ''' Plain pass-through to its backing field; being Overridable lets a derived class change how
    ''' the flag is read or stored.
    ''' </summary>
    Public Overridable Property ExecuteSpreadsheetExportsFlag As Boolean
        Get
            Return m_ExecuteSpreadsheetExportsFlag
        End Get
        Set(value As Boolean)
            m_ExecuteSpreadsheetExportsFlag = value
        End Set
    End Property
    Public Overridable Property IsReportingDiagnostics As Boolean
        Get
            Return m_IsReportingDiagnostics
        End Get
        Set(value As Boolean)
            m_IsReportingDiagnostics = value
        End Set
    End Property
    Friend Overridable ReadOnly Property WriteResultsToDbFlag As Boolean
        Get
            ' Only OnlyToMemory turns database writes off; every other ForecastOutputOptions
            ' value, including any added later, returns True.
            If ForecastOutputOption = ForecastOutputOptions.OnlyToMemory Then Return False Else Return True
        End Get
    End Property
    ''' <summary>
    ''' Because of WithEvents, assigning a new object detaches any Handles-clause handlers from the
    ''' old object and attaches them to the new one, so replace these objects by assignment rather
    ''' than by mutating a copy.
    ''' </summary>
    Private WithEvents m_TimeSteps As SetOfTimeStepsSpecifications
    Private WithEvents m_CalcProgress As CalculationProgress

    Private m_Units As String ' Either "SI", "Metric" or "Field"

    Private m_ReadPermissionRule As DatabaseItem.RunPermissionRules
    Private m_WritePermissionRule As DatabaseItem.RunPermissionRules
    Private m_Database As FUTUREDatabase
    Private m_TrackOilAndGasComposition As Boolean
    Private m_UseProdPerCalDayInDeclinePlot As Boolean
    Public UseReportStepsForNewWellsEtc As Boolean
    Private m_ReportPeriod As Integer

    Private m_DisableInteractiveDecline_b As Boolean


    Private m_TopGroupTimeCorrelation As Double
    Private m_TopGroupRatesCorrelation As Double
    Private m_TopGroupReservesCorrelation As Double
    Private m_LowerGroupTimeCorrelation As Double
    Private m_LowerGroupRatesCorrelation As Double
    Private m_LowerGroupReservesCorrelation As Double
    Private m_EntityTimeCorrelation As Double
    Private m_EntityRatesCorrelation As Double
    Private m_EntityReservesCorrelation As Double
    Private m_ScenariosInOrderOfIncreasingReservesProbability As List(Of Scenario)
    Private m_ScenariosInOrderOfIncreasingRatesProbability As List(Of Scenario)
    Private m_ScenariosInOrderOfIncreasingDurationProbability As List(Of Scenario)
    Private m_ThreadForReadingWellHistoricals As Thread 'we will put the reading of these data onto a separate thread so that the GUI does not become unresponsive.
    Public Event ScenariosEdited As ScenariosEditedEventHandler 'This event is raised whenever any project group edits a project.
    Public Event ModelPropertiesEdited As ModelPropertiesEditedEventHandler
    Public Event EntityAdded As EntityAddedEventHandler
    Public Event EntityRemoved As EntityRemovedEventHandler
#End Region

#Region "Declarations_for_scenario_aggregation"
#End Region

#Region "Declarations_concerning_scenarios and forecasts"
    Private m_ActiveScenario As Scenario
#End Region

#Region "Gas equivalence"
    Public Property KscfGasPerBoe As Double
        Get
            Return m_KscfGasPerBoe
        End Get
        Set(value As Double)
            ' Values outside 1 to 100 fall back to 10. NaN fails both comparisons, so it also
            ' becomes 10. Because And does not short-circuit, both tests are always evaluated.
            ' Example: 0.5 gives 10 and 6 stays 6. The range check also keeps the division below
            ' away from zero.
            If Not (value >= 1 And value <= 100) Then
                value = 10
            End If
            m_KscfGasPerBoe = value
            ' The reciprocal is recomputed on every set, so BoePerKscfProdGas, which has no
            ' setter, stays consistent with this value. Example: 6 kscf per boe gives about 0.1667
            ' boe per kscf.
            m_BoePerKscfProdGas = 1 / value
        End Set
    End Property

    Public ReadOnly Property BoePerKscfProdGas As Double
        Get
            Return m_BoePerKscfProdGas
        End Get
    End Property
#End Region

    Friend ReadOnly Property LinearSolverToLongString As String
        Get
            ' Any solver value other than the two named ones, including an unexpected one, is
            ' labelled as interior point.
            Select Case LinearSolver
                Case LinearSolvers.EvvezoSimplex
                    Return "Evvezo Neumaier Simplex"
                Case LinearSolvers.HighsSimplex
                    Return "HiGHS Simplex"
                Case Else
                    Return "HiGHS Interior Point"
            End Select
        End Get
    End Property

#Region "User-defined fluid"
    Friend Property UdfName As String
        Get
            Return m_UdfName
        End Get
        Set(value As String)
            ' Null, empty or whitespace-only names are ignored, and the previous name is kept.
            If Not String.IsNullOrWhiteSpace(value) Then
                m_UdfName = value
            End If
        End Set
    End Property

    Friend ReadOnly Property UdfRatePhysicalQuantity As Module1.PhysicalQuantityList
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return Module1.PhysicalQuantityList.ftGasRate
                Case UdfTypes.Liquid
                    Return Module1.PhysicalQuantityList.ftLiquidRate
                Case UdfTypes.Other
                    Return Module1.PhysicalQuantityList.ftOther
            End Select
            ' Reached only when UdfType matches none of the three cases. Because the return type
            ' is an enum, Nothing becomes that enum's zero value rather than a null.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' For Gas and Liquid this returns the inverse of the quantity that UdfRatePhysicalQuantity
    ''' gives, while Other stays ftOther in both properties.
    ''' </summary>
    Friend ReadOnly Property UdfInverseRatePhysicalQuantity As Module1.PhysicalQuantityList
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return Module1.PhysicalQuantityList.ftInverseGas
                Case UdfTypes.Liquid
                    Return Module1.PhysicalQuantityList.ftInverseLiquid
                Case UdfTypes.Other
                    Return Module1.PhysicalQuantityList.ftOther
            End Select
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gives the quantity used to weight a liquid volume for each fluid type. The Liquid case is
    ''' liquid against liquid and is treated as ftOther, matching the "V/V" label in
    ''' UdfLiquidWeightUnitsString.
    ''' </summary>
    Friend ReadOnly Property UdfLiquidWeightPhysicalQuantity As Module1.PhysicalQuantityList
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return Module1.PhysicalQuantityList.ftGOR
                Case UdfTypes.Liquid
                    Return Module1.PhysicalQuantityList.ftOther
                Case UdfTypes.Other
                    Return Module1.PhysicalQuantityList.ftInverseLiquid
            End Select
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Mirrors UdfLiquidWeightPhysicalQuantity with the gas and liquid roles swapped: Gas against
    ''' gas is ftOther, which matches "V/V" in UdfGasWeightUnitsString.
    ''' </summary>
    Friend ReadOnly Property UdfGasWeightPhysicalQuantity As Module1.PhysicalQuantityList
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return Module1.PhysicalQuantityList.ftOther
                Case UdfTypes.Liquid
                    Return Module1.PhysicalQuantityList.ftCGR
                Case UdfTypes.Other
                    Return Module1.PhysicalQuantityList.ftInverseGas
            End Select
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Pairs with UdfTransformationToGasUnitsString. The same-phase case (Gas) is dimensionless
    ''' ftOther, Liquid uses a gas-oil ratio and Other uses a gas rate.
    ''' </summary>
    Friend ReadOnly Property UdfTransformationToGasPhysicalQuantity As Module1.PhysicalQuantityList
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return Module1.PhysicalQuantityList.ftOther
                Case UdfTypes.Liquid
                    Return Module1.PhysicalQuantityList.ftGOR
                Case UdfTypes.Other
                    Return Module1.PhysicalQuantityList.ftGasRate
            End Select
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property UdfTransformationToGasUnitsString As String
        Get
            ' Any Units value other than "Metric", including "SI", gets the field labels in the
            ' Else branch.
            If Units = "Metric" Then
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "V/V"
                    Case UdfTypes.Liquid
                        Return "ksm³/sm³"
                    Case UdfTypes.Other
                        Return "ksm³/unit"
                End Select
            Else
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "V/V"
                    Case UdfTypes.Liquid
                        Return "kscf/stb"
                    Case UdfTypes.Other
                        Return "kscf/unit"
                End Select
            End If
            ' Returned only if UdfType matches no case, giving the caller a null label.
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property UdfTransformationToLiquidUnitsString As String
        Get
            If Units = "Metric" Then
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "sm³/ksm³"
                    Case UdfTypes.Liquid
                        Return "V/V"
                    Case UdfTypes.Other
                        Return "sm³/unit"
                End Select
            Else
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "stb/kscf"
                    Case UdfTypes.Liquid
                        Return "V/V"
                    Case UdfTypes.Other
                        Return "stb/unit"
                End Select
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Pairs with UdfTransformationToLiquidUnitsString. Gas uses a condensate-gas ratio, Liquid is
    ''' dimensionless and Other uses a liquid rate.
    ''' </summary>
    Friend ReadOnly Property UdfTransformationToLiquidPhysicalQuantity As Module1.PhysicalQuantityList
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return Module1.PhysicalQuantityList.ftCGR
                Case UdfTypes.Liquid
                    Return Module1.PhysicalQuantityList.ftOther
                Case UdfTypes.Other
                    Return Module1.PhysicalQuantityList.ftLiquidRate
            End Select
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Intended as the metric multiplier for the transformation to liquid. Only Gas scales, by
    ''' 1000. Example: passing 1000 as MetricMultiplier to ConvertFromFieldToGuiUnitsDbl multiplies
    ''' the converted value by 1000. An unmatched UdfType returns 0, which would zero any product it
    ''' is used in.
    ''' </summary>
    Friend ReadOnly Property UdfTransformationToLiquidFieldToMetricConversionMultiplier As Double
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return 1000
                Case UdfTypes.Liquid
                    Return 1
                Case UdfTypes.Other
                    Return 1
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Mirror of the liquid-transformation multiplier: here only Liquid scales, by 1000, and an
    ''' unmatched UdfType again yields 0.
    ''' </summary>
    Friend ReadOnly Property UdfGasWeightFieldToMetricConversionMultiplier As Double
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return 1
                Case UdfTypes.Liquid
                    Return 1000
                Case UdfTypes.Other
                    Return 1
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other multipliers there is no zero fallback: every type other than Gas, including
    ''' an unmatched one, gets 1, and only Gas gets 0.001.
    ''' </summary>
    Friend ReadOnly Property UdfRateFieldToMetricConversionMultiplier As Double
        Get
            If UdfType = UdfTypes.Gas Then
                Return 0.001
            Else
                Return 1
            End If
        End Get
    End Property

    Friend ReadOnly Property UdfLiquidWeightUnitsString As String
        Get
            ' As with the other label properties, every Units value other than "Metric" uses the
            ' field labels.
            If Units = "Metric" Then
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "ksm³/sm³"
                    Case UdfTypes.Liquid
                        Return "V/V"
                    Case UdfTypes.Other
                        Return "per sm³"
                End Select
            Else
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "kscf/stb"
                    Case UdfTypes.Liquid
                        Return "V/V"
                    Case UdfTypes.Other
                        Return "per stb"
                End Select
            End If
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property UdfGasWeightUnitsString As String
        Get
            If Units = "Metric" Then
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "V/V"
                    Case UdfTypes.Liquid
                        Return "sm³/ksm³"
                    Case UdfTypes.Other
                        Return "per ksm³"
                End Select
            Else
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "V/V"
                    Case UdfTypes.Liquid
                        Return "stb/kscf"
                    Case UdfTypes.Other
                        Return "per kscf"
                End Select
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Other gets an empty label in both unit systems, because a fluid of that type has no standard
    ''' volume unit.
    ''' </summary>
    Friend ReadOnly Property UdfPerVolUnitsString As String
        Get
            If Units = "Metric" Then
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "per sm³"
                    Case UdfTypes.Liquid
                        Return "per sm³"
                    Case UdfTypes.Other
                        Return ""
                End Select
            Else
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "per scf"
                    Case UdfTypes.Liquid
                        Return "per stb"
                    Case UdfTypes.Other
                        Return ""
                End Select
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gas rates are labelled in thousands of standard volumes per day; liquid rates are in single
    ''' standard volumes per day.
    ''' </summary>
    Friend ReadOnly Property UdfRateUnitsString As String
        Get
            If Units = "Metric" Then
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "k sm³/day"
                    Case UdfTypes.Liquid
                        Return "sm³/day"
                    Case UdfTypes.Other
                        Return "per day"
                End Select
            Else
                Select Case UdfType
                    Case UdfTypes.Gas
                        Return "k scf/day"
                    Case UdfTypes.Liquid
                        Return "stb/day"
                    Case UdfTypes.Other
                        Return "per day"
                End Select
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gas uses cubic metres per cubic foot and Liquid uses cubic metres per barrel, so field
    ''' volumes become metric standard volumes. Example: 1000 scf × 0.02831657936 ≈ 28.32 sm³. Other
    ''' is left unscaled, and an unmatched type gives 0.
    ''' </summary>
    Friend ReadOnly Property UdfFieldToMetricFactor As Double
        Get
            Select Case UdfType
                Case UdfTypes.Gas
                    Return 0.02831657936
                Case UdfTypes.Liquid
                    Return 0.158987
                Case UdfTypes.Other
                    Return 1
            End Select
            Return 0
        End Get
    End Property
#End Region

#Region "Units conversion"
    Public ReadOnly Property Units_Label As UnitsLabel
        Get
            Return m_Units_Label
        End Get
    End Property

    ''' <summary>
    ''' Produces the GUI text for a field-unit value. NaN becomes a blank and -999.25 becomes
    ''' "&lt;Unchanged&gt;", which ConvertFromGuiStringToFieldUnits maps back to -999.25. Any other
    ''' value is formatted with G12, giving at most 12 significant digits and the current culture's
    ''' decimal separator.
    ''' </summary>
    Friend Function ConvertFromFieldToGuiUnitsString(Value As Double, PhyQuantity As Module1.PhysicalQuantityList, Optional MetricMultiplier As Double = 1, Optional FieldMultiplier As Double = 1) As String
        If Double.IsNaN(Value) Then
            Return ""
        ElseIf Value = -999.25 Then
            Return "<Unchanged>"
        Else
            Return ConvertFromFieldToGuiUnitsDbl(Value, PhyQuantity, MetricMultiplier, FieldMultiplier).ToString("G12", CultureInfo.CurrentCulture)
        End If
    End Function

    Friend Function ConvertFromFieldToGuiUnitsDbl(Value As Double, PhyQuantity As Module1.PhysicalQuantityList, Optional MetricMultiplier As Double = 1, Optional FieldMultiplier As Double = 1) As Double
        ' The sentinels are returned untouched so they are never converted into meaningless
        ' numbers. Or evaluates both tests, which is harmless here.
        If Double.IsNaN(Value) Or Value = -999.25 Then
            Return Value
        Else
            If Units = "Metric" Then
                ' In Metric mode the field value is converted by ConvertUnit and then scaled by
                ' MetricMultiplier; Round_Value is not applied on this branch.
                Return MetricMultiplier * Module1.ConvertUnit(Value, PhyQuantity, Module1.UnitsSystem.ftField, Module1.UnitsSystem.ftMetric)
            Else
                ' Any other Units value shows the stored field value unconverted, passed through
                ' Round_Value and scaled by FieldMultiplier.
                Return FieldMultiplier * Module1.Round_Value(Value)
            End If
        End If
    End Function

    Friend Function ConvertFromGuiStringToFieldUnits(Value As String, PhyQuantity As Module1.PhysicalQuantityList, Optional ByRef MetricMultiplier As Double = 1, Optional ByRef FieldMultiplier As Double = 1) As Double
        ' The null check must come first because the later ToLower call would fail on Nothing.
        If Value Is Nothing Then
            Return Double.NaN
        ElseIf IsNumeric(Value) Then
            ' A numeric entry is read in GUI units and converted to field units. The multiplier is
            ' applied to the field-unit result, after the conversion.
            If Units = "Metric" Then
                Return MetricMultiplier * Module1.ConvertUnit(Utilities.ftCDbl(Value), PhyQuantity, Module1.UnitsSystem.ftMetric, Module1.UnitsSystem.ftField)
            Else
                Return FieldMultiplier * Utilities.ftCDbl(Value)
            End If
        ElseIf Value.ToLower().Contains("unchanged") Then
            Return -999.25
        Else
            Return Double.NaN
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing for a null list. An empty list gives a zero-length array, because the upper
    ''' bound is -1. Each element is converted with multipliers of 1, and index order is preserved.
    ''' </summary>
    Friend Function ConvertListOfFieldUnitDoublesToGUIStringArray(ListOfDoublesInFieldUnits As List(Of Double), PhyQuantity As Module1.PhysicalQuantityList) As String()
        If ListOfDoublesInFieldUnits Is Nothing Then
            Return Nothing
        Else
            Dim result(ListOfDoublesInFieldUnits.Count - 1) As String
            For i As Integer = 0 To ListOfDoublesInFieldUnits.Count - 1
                result(i) = ConvertFromFieldToGuiUnitsString(ListOfDoublesInFieldUnits(i), PhyQuantity)
            Next
            Return result
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing for a null array. Unparseable entries become NaN rather than being dropped,
    ''' so output indexes line up with the input.
    ''' </summary>
    Friend Function ConvertGUIStringArrayToListOfFieldUnitDoubles(inputStringArray As String(), PhyQuantity As Module1.PhysicalQuantityList) As List(Of Double)
        If inputStringArray Is Nothing Then
            Return Nothing
        Else
            Dim result As New List(Of Double)(inputStringArray.Length)
            For i As Integer = 0 To inputStringArray.Length - 1
                result.Add(ConvertFromGuiStringToFieldUnits(inputStringArray(i), PhyQuantity))
            Next
            Return result
        End If
    End Function
#End Region

#Region "Calculation status"
    ''' <summary>
    ''' Three calculation status levels, from errors down to minor problems, each a pass-through to
    ''' its backing field. Being Overridable lets a derived class change how they are stored or
    ''' reported.
    ''' </summary>
    Friend Overridable Property ErrorEncounteredDuringCalculation As Boolean
        Get
            Return m_ErrorEncounteredDuringCalculation
        End Get
        Set(value As Boolean)
            m_ErrorEncounteredDuringCalculation = value
        End Set
    End Property

    Friend Overridable Property ProblemsEncounteredDuringCalculation As Boolean
        Get
            Return m_ProblemsEncounteredDuringCalculation
        End Get
        Set(value As Boolean)
            m_ProblemsEncounteredDuringCalculation = value
        End Set
    End Property

    Friend Overridable Property MinorProblemsEncounteredDuringCalculations As Boolean
        Get
            Return m_MinorProblemsEncounteredDuringCalculations
        End Get
        Set(value As Boolean)
            m_MinorProblemsEncounteredDuringCalculations = value
        End Set
    End Property
#End Region

End Class
