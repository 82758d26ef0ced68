' Handles the resampling date options and works out the conversion factors and unit labels for the
' form's results. The date radio buttons show or hide the matching panels. When dates are taken
' from a database run, m_DatesArray is refilled from the production profile of the first selected
' entity. SetConversionFactorsAndUnitStrings reads m_UnitSystem and the oil, gas and water
' exponent multipliers, so those must be set before it runs. It fills the shared factor and unit
' fields for every fluid, and the user-defined fluid then copies the gas or oil values it has just
' computed.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Partial Public Class ResampleDataAndResultsForm
    Inherits FutureBaseModalForm

    Private Sub ResamplingDateOptionChanged(sender As Object, e As EventArgs) Handles NoResamplingOption.CheckedChanged, SpecifyDatesOption.CheckedChanged, DatesFromSpectreOption.CheckedChanged
        Try
            ' CheckedChanged fires for the button being cleared as well as the one being set, so
            ' acting only on the checked sender runs this block once per switch.
            If DirectCast(sender, RadioButton).Checked Then
                UseDateFromSpectrePanel.Visible = DatesFromSpectreOption.Checked
                UcDateIntervalStep1.Visible = SpecifyDatesOption.Checked
                UcDateIntervalStep1.dgvTimeStepCollection.ClearSelection()

                ' Disable UseHistoricals checkbox when "no resampling" is selected
                UseHistoricalsCheckBox.Enabled = Not NoResamplingOption.Checked

                If DatesFromSpectreOption.Checked Then
                    UpdateDatesArrayFromDBRun()
                End If
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DateEntityListTable_SelectionChanged(sender As Object, e As EventArgs) Handles DateEntityListTable.SelectionChanged
        ' Selection events raised while the form is being filled are ignored, so the array is not
        ' reloaded midway through setup.
        If m_initializing Then Exit Sub
        Try
            UpdateDatesArrayFromDBRun()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' m_DatesArray keeps its previous value when there is no run, no selected entity or no profile
    ''' data, and only the first selected entity's dates are used.
    ''' </summary>
    Private Sub UpdateDatesArrayFromDBRun()
        Dim db_run As DatabaseRun = TryCast(DateModelBrowseControl.DBItem, DatabaseRun)
        If db_run Is Nothing Then Exit Sub

        Dim selectedEntityNames As IEnumerable(Of String) = DateEntityListTable.GetSelectedEntities().Cast(Of String)()
        If Not selectedEntityNames.Any Then Exit Sub

        Dim db_prof As DatabaseProductionProfile = db_run.GetDatabaseProfile(selectedEntityNames.First)
        If db_prof.NoDataFound Then Exit Sub

        m_DatesArray = db_prof.DatesArray

    End Sub

    ''' <summary>
    ''' With exp 3 this gives "M", or "k" when use_k_not_M is set (gas labels use it); 6 gives "MM";
    ''' an unlisted exponent such as 4 gives "10^4".
    ''' </summary>
    Private Function unitPrefix(exp As Integer, Optional use_k_not_M As Boolean = False) As String
        Select Case exp
            Case 0
                Return ""
            Case 3
                If use_k_not_M Then
                    Return "k"
                Else
                    Return "M"
                End If
            Case 6
                Return "MM"
            Case 9
                Return "B"
            Case 12
                Return "T"
            Case Else
                Return "10^" & exp.ToString
        End Select
    End Function

    Private Sub SetConversionFactorsAndUnitStrings()

        If m_UnitSystem.IsMetric Then
            ' 0.158987 is cubic metres per barrel, and the power of ten scales the result to the
            ' prefix, so m_OilExpMult 3 gives 0.158987e-3 with the label "Msm³".
            m_oilConvFactor = 0.158987 * Math.Pow(10.0, -m_OilExpMult)
            m_waterConvFactor = 0.158987 * Math.Pow(10.0, -m_WaterExpMult)
            ' 28.31657936 is cubic metres per thousand cubic feet, which matches the field branch
            ' treating source gas as thousands of scf.
            m_gasConvFactor = 28.31657936 * Math.Pow(10.0, -m_GasExpMult)
            m_pressConvFactor = 0.06894757

            m_oilRateUnit = unitPrefix(m_OilExpMult) & "sm³/day"
            m_gasRateUnit = unitPrefix(m_GasExpMult, True) & "sm³/day"
            m_waterRateUnit = unitPrefix(m_WaterExpMult) & "sm³/day"

            m_oilCumUnit = unitPrefix(m_OilExpMult) & "sm³"
            m_gasCumUnit = unitPrefix(m_GasExpMult, True) & "sm³"
            m_waterCumUnit = unitPrefix(m_WaterExpMult) & "sm³"

            m_pressUnit = "bara"
        Else
            m_oilConvFactor = Math.Pow(10.0, -m_OilExpMult)
            m_waterConvFactor = Math.Pow(10.0, -m_WaterExpMult)
            ' The +3 shifts from thousands of scf to plain scf, so m_GasExpMult 6 gives 10^-3 with
            ' the label "MMscf".
            m_gasConvFactor = Math.Pow(10.0, -m_GasExpMult + 3)
            m_pressConvFactor = 1

            m_oilRateUnit = unitPrefix(m_OilExpMult) & "stb/day"
            m_gasRateUnit = unitPrefix(m_GasExpMult, True) & "scf/day"
            m_waterRateUnit = unitPrefix(m_WaterExpMult) & "stb/day"

            m_oilCumUnit = unitPrefix(m_OilExpMult) & "stb"
            m_gasCumUnit = unitPrefix(m_GasExpMult, True) & "scf"
            m_waterCumUnit = unitPrefix(m_WaterExpMult) & "stb"

            m_pressUnit = "psia"
        End If

        ' Look at run type and UDFtype and use it to intiite the UDF conversions.
        Dim db_run As DatabaseRun = ProfilesCollection?.First()?.ParentRun

        ' The defaults are set before the run check, so they stay in force when no run is
        ' available.
        m_UdfName = "UserDefinedFluid"
        m_UdfConvFactor = 1.0
        m_UdfRateUnit = "units/day"
        m_UdfCumUnit = "units"
        m_powerConvFactor = 1.0
        m_GHGConvFactor = 1.0
        m_powerUnit = "kW"
        m_GHGRateUnit = "tonne CO₂e/day"
        m_powerCumUnit = "kW-day"
        m_GHGCumUnit = "tonne CO₂e"

        'Exit if runis not available
        If db_run Is Nothing Then Exit Sub

        If Not String.IsNullOrWhiteSpace(db_run.UdfName) Then
            m_UdfName = db_run.UdfName
        End If

        ' Gas and Liquid reuse the factors computed above, so this must stay after them; Other and
        ' unknown types keep the 1.0 factor and generic "units" labels.
        Select Case db_run.UdfType
            Case Model.UdfTypes.Gas
                m_UdfConvFactor = m_gasConvFactor
                m_UdfRateUnit = m_gasRateUnit
                m_UdfCumUnit = m_gasCumUnit
            Case Model.UdfTypes.Liquid
                m_UdfConvFactor = m_oilConvFactor
                m_UdfRateUnit = m_oilRateUnit
                m_UdfCumUnit = m_oilCumUnit
            Case Model.UdfTypes.Other
            Case Else

        End Select

    End Sub

End Class
