' Holds one profile's numeric block along with its dates, owning entity, run name and parent
' hierarchy names. The constants give a fixed position to each quantity in that block, covering
' rates, cumulatives, capacities, well counts, pressures, gas composition and power figures.
' Nothing in this part reads or writes the fields, so callers fill them directly after
' construction. A private enum names the choices of which indices to include.
Imports System.Data.Common
Imports Microsoft.VisualBasic.CompilerServices
Imports Syncfusion.DataSource.Extensions
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class ResampleDataAndResultsForm
	Inherits FutureBaseModalForm

    Friend Class ProfileData

        ''' <summary>
        ''' Leaves every field at its default: arrays and strings are Nothing, IsTransposed is False
        ''' and StartDate is Date.MinValue.
        ''' </summary>
        Public Sub New()
        End Sub


        ''' <summary>
        ''' Starts as Nothing, so callers must allocate it before indexing. The Index constants
        ''' below are positions 0 to 73 within it.
        ''' </summary>
        Friend Numbers As Double(,)
        ''' <summary>
        ''' Starts as Nothing, and no length link to Numbers is enforced here.
        ''' </summary>
        Friend Dates As Date()
        ''' <summary>
        ''' Defaults to False, and nothing in this class reads it.
        ''' </summary>
        Friend IsTransposed As Boolean

        Friend EntityName As String
        Friend RunName As String
        Friend ParentField As String
        Friend ParentReservoir As String
        Friend ParentNode As String
        Friend ParentProject As String
        Friend ParentProjectGroup As String
        ''' <summary>
        ''' Starts as Nothing until a caller assigns an array.
        ''' </summary>
        Friend CategoryNames As String()

        ''' <summary>
        ''' Defaults to Date.MinValue until assigned, and it is kept separately from the Dates
        ''' array.
        ''' </summary>
        Friend StartDate As Date

        ''' <summary>
        ''' The index constants run contiguously from 0 to 73 with no gaps or duplicates, so each
        ''' quantity owns exactly one slot. Renumbering one moves where every reader and writer of
        ''' that quantity looks.
        ''' </summary>
        Friend Const OilRateIndex As Integer = 0
        Friend Const CondensateRateIndex As Integer = 1
        Friend Const TotalGasRateIndex As Integer = 2
        Friend Const ProducedGasRateIndex As Integer = 3
        Friend Const SolutionGasRateIndex As Integer = 4
        Friend Const WaterRateIndex As Integer = 5
        Friend Const LiftGasRateIndex As Integer = 6
        Friend Const GasInjectionRateIndex As Integer = 7
        Friend Const WaterInjectionRateIndex As Integer = 8
        Friend Const UptimeFractionIndex As Integer = 9
        Friend Const ActiveWellsIndex As Integer = 10
        Friend Const OilCumulativeIndex As Integer = 11
        Friend Const CondensateCumulativeIndex As Integer = 12
        Friend Const TotalGasCumulativeIndex As Integer = 13
        Friend Const ProducedGasCumulativeIndex As Integer = 14
        Friend Const SolutionGasCumulativeIndex As Integer = 15
        Friend Const WaterCumulativeIndex As Integer = 16
        Friend Const LiftGasCumulativeIndex As Integer = 17
        Friend Const GasInjectionCumulativeIndex As Integer = 18
        Friend Const WaterInjectionCumulativeIndex As Integer = 19
        Friend Const ProductionDaysCumulativeIndex As Integer = 20
        Friend Const AbandonedWellsIndex As Integer = 21
        Friend Const FlowingWellsIndex As Integer = 22
        Friend Const ProducingWellsIndex As Integer = 23
        Friend Const InjectingWellsIndex As Integer = 24
        Friend Const ShutInWellsIndex As Integer = 25
        Friend Const OilCapacityIndex As Integer = 26
        Friend Const TotalGasCapacityIndex As Integer = 27
        Friend Const ProducedGasCapacityIndex As Integer = 28
        Friend Const WaterCapacityIndex As Integer = 29
        Friend Const LiquidCapacityIndex As Integer = 30
        Friend Const LiftGasCapacityIndex As Integer = 31
        Friend Const GasInjectionCapacityIndex As Integer = 32
        Friend Const WaterInjectionCapacityIndex As Integer = 33
        Friend Const ManifoldPressureIndex As Integer = 34
        Friend Const PipeEndPressureIndex As Integer = 35
        Friend Const LocalReservoirPressureIndex As Integer = 36
        Friend Const GasSpecificGravityIndex As Integer = 37
        ''' <summary>
        ''' C1 through C7, CO2, N2, H2S and Other occupy the consecutive slots 38 to 48.
        ''' </summary>
        Friend Const C1Index As Integer = 38
        Friend Const C2Index As Integer = 39
        Friend Const C3Index As Integer = 40
        Friend Const C4Index As Integer = 41
        Friend Const C5Index As Integer = 42
        Friend Const C6Index As Integer = 43
        Friend Const C7Index As Integer = 44
        Friend Const CO2Index As Integer = 45
        Friend Const N2Index As Integer = 46
        Friend Const H2SIndex As Integer = 47
        Friend Const OtherIndex As Integer = 48
        Friend Const OilSpecificGravityIndex As Integer = 49
        Friend Const UdfRateIndex As Integer = 50
        Friend Const UdfCumulativeIndex As Integer = 51
        Friend Const UdfCapacityIndex As Integer = 52
        Friend Const PowerSuppliedRateIndex As Integer = 53
        Friend Const PowerUsedRateIndex As Integer = 54
        Friend Const PowerGeneratedRateIndex As Integer = 55
        Friend Const GHGRateIndex As Integer = 56
        Friend Const PowerSuppliedCumulativeIndex As Integer = 57
        Friend Const PowerUsedCumulativeIndex As Integer = 58
        Friend Const PowerGeneratedCumulativeIndex As Integer = 59
        Friend Const GHGCumulativeIndex As Integer = 60
        Friend Const PowerSuppliedCapacityIndex As Integer = 61
        Friend Const PowerUsedCapacityIndex As Integer = 62
        Friend Const PowerGeneratedCapacityIndex As Integer = 63
        Friend Const GHGCapacityIndex As Integer = 64
        Friend Const VoidageRateIndex As Integer = 65
        Friend Const VoidageCumulativeIndex As Integer = 66
        Friend Const VoidageCapacityIndex As Integer = 67
        Friend Const ReplacementRateIndex As Integer = 68
        Friend Const ReplacementCumulativeIndex As Integer = 69
        Friend Const ReplacementCapacityIndex As Integer = 70
        Friend Const LiftGasUsedRateIndex As Integer = 71
        Friend Const LiftGasUsedCumulativeIndex As Integer = 72
        Friend Const LiftGasUsedCapacityIndex As Integer = 73

        ''' <summary>
        ''' Equals the last index plus one, so 73 + 1 = 74, and a dimension sized by it holds every
        ''' constant above. Adding a constant at 74 requires raising this to 75, or that slot falls
        ''' outside the array.
        ''' </summary>
        Friend Const NumbersColumnCount As Integer = 74
    End Class

    ''' <summary>
    ''' With no explicit values the members are 0 to 3, so an unassigned variable of this type reads
    ''' as IncludeAll.
    ''' </summary>
    Private Enum IncludedIndices
        IncludeAll
        ForReImport
        Rates
        Cumulatives
    End Enum

End Class
