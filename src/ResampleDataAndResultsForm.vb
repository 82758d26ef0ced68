' Declares the state fields of a modal form derived from FutureBaseModalForm, and releases its
' designer component container when the form is disposed.
Imports FUTURE.DCA


<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ResampleDataAndResultsForm
    Inherits FUTURE.FutureBaseModalForm

    ''' <summary>
    ''' Designer component container, released only through Dispose below.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ' Designer
    Friend WithEvents Panel2 As Panel

    Private m_initializing As Boolean
    Private m_UnitSystem As UnitsLabel
    Private m_excelfilename As String
    Private m_ProfilesCollection As List(Of DatabaseProductionProfile)
    Private m_NumNoDataProfiles As Integer
    Private m_UpdatingProfilesCollectionThread As System.Threading.Thread
    Private m_TransposeTable As Boolean
    Private m_DatesArray As DateTime()
    Private m_DbRun As DatabaseRun
    Private m_ModelForWellInfo As DatabaseRun
    ''' <summary>
    ''' Friend, so other code in the same assembly can set it; SortedSet keeps the names unique and
    ''' ordered.
    ''' </summary>
    Friend NamesToBeSelectedAtFormLoad As SortedSet(Of String)
    ''' <summary>
    ''' Conversion factors are held as Double, alongside separate rate and cumulative unit label
    ''' strings.
    ''' </summary>
    Private m_oilConvFactor As Double
    Private m_waterConvFactor As Double
    Private m_gasConvFactor As Double
    Private m_pressConvFactor As Double
    Private m_oilRateUnit As String
    Private m_gasRateUnit As String
    Private m_waterRateUnit As String
    Private m_oilCumUnit As String
    Private m_gasCumUnit As String
    Private m_waterCumUnit As String
    Private m_pressUnit As String
    Private m_UdfName As String
    Private m_UdfConvFactor As Double
    Private m_UdfRateUnit As String
    Private m_UdfCumUnit As String
    Private m_powerConvFactor As Double
    Private m_GHGConvFactor As Double
    Private m_powerUnit As String
    Private m_powerCumUnit As String
    Private m_GHGRateUnit As String
    Private m_GHGCumUnit As String
    Private m_VoidageUnit As String
    ''' <summary>
    ''' Compile-time constant sheet name, fixed for every instance.
    ''' </summary>
    Private Const DEFAULT_SHEETNAME As String = "FUTURE_Resampled_Data"
    Private m_ResamplingSuccessful As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' AndAlso short-circuits, so Dispose is never called on Nothing, and components are left
        ' alone when disposing is False.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Sits outside the If, so the base class cleans up on both paths.
        MyBase.Dispose(disposing)
    End Sub
End Class
