''' <summary>
''' Base of SpreadsheetInput and SpreadsheetExport: writes a constant or a value of its source
''' entity's results profile into the workbook of its parent calculation, for the calculation's
''' current date.
''' </summary>
Public MustInherit Class SpreadsheetInputOrExport
    Inherits SpreadsheetInOrOutPut

    ''' <summary>
    ''' ProfileRatesPerCalendarDay writes 11 cells (down the cells for a row of dates, else across) in
    ''' the order a SpreadsheetOutput reads them: oil, condensate, total gas, produced gas, solution
    ''' gas, water, lift gas, injection gas, injection water, uptime fraction, active wells.
    ''' </summary>
    Enum InputTypes
        ProfileRatesPerCalendarDay
        Constant
        OilRate
        TotalGasRate
        WaterRate
        OilCumulative
        TotalGasCumulative
        WaterCumulative
        ActiveWells
        StepDate
    End Enum

    Private m_InputType As InputTypes = InputTypes.ProfileRatesPerCalendarDay
    Private m_SourceEntity As EntityInModelWithForecastProfile
    Private m_ValueForConstant As Double

    Public Sub New()
    End Sub
    Public Sub New(Parent_Model As Model, EntityName As String)
        MyBase.New(Parent_Model, EntityName)
    End Sub

    Public Property InputType As InputTypes
        Get
            Return m_InputType
        End Get
        Set(value As InputTypes)
            m_InputType = value
        End Set
    End Property
    Public Property ValueForConstant As Double
        Get
            Return m_ValueForConstant
        End Get
        Set(value As Double)
            m_ValueForConstant = value
        End Set
    End Property
    Public Property SourceEntity As EntityInModelWithForecastProfile
        Get
            Return m_SourceEntity
        End Get
        Set(value As EntityInModelWithForecastProfile)
            m_SourceEntity = value
        End Set
    End Property
    ''' <summary>Blank for no source entity; otherwise looked up in the parent model.</summary>
    Public Property SourceEntityName As String
        Get
            If m_SourceEntity Is Nothing Then Return ""
            Return m_SourceEntity.Name
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                m_SourceEntity = Nothing
            Else
                m_SourceEntity = ParentModel.EntityWithProfileFoundFromName(value)
            End If
        End Set
    End Property

    Friend Sub WriteToSpreadsheet()
        Dim cells As SpreadsheetGear.IRange = SsgRange
        Select Case InputType
            Case InputTypes.Constant
                cells.Value = ValueForConstant
            Case InputTypes.StepDate
                cells(0, 0).Value = ParentCalculation.CurrentDate
            Case Else
                If SourceEntity Is Nothing Then Throw New ApplicationException("'" & Name & "' needs a source entity for input type " & InputType.ToString & ".")
                ' Dates from a range are written at the end of each calculation step, before the
                ' reporting profiles take the step in: the results profile holds it, by step dates.
                Dim Profile As DatabaseProductionProfile = SourceEntity.ReportingProfile
                If ParentCalculation.DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange Then
                    If SourceEntity.UsesSumOfWellsForProfiles Then
                        ' An entity summing its wells fills no results profile: its members' are summed instead.
                        Profile = New DatabaseProductionProfile With {.DatesArray = ParentModel.MeAsForecastRun.TimeStepArray}
                        For Each Member As KeyValuePair(Of Node, DoubleFluidSet) In SourceEntity.WeightedNodes.InternalDictionary
                            Member.Key.ResultsProfile.DatesArray = ParentModel.MeAsForecastRun.TimeStepArray
                            Profile.AddAnotherProfileToMe(Member.Key.ResultsProfile, Member.Value.Oil)
                        Next
                    Else
                        Profile = SourceEntity.ResultsProfile : Profile.DatesArray = ParentModel.MeAsForecastRun.TimeStepArray
                    End If
                End If
                Dim values() As Double = ProfileValues(Profile)
                For i As Integer = 0 To values.GetUpperBound(0)
                    If ParentCalculation.Uses_A_RowOfDates Then cells(i, 0).Value = values(i) Else cells(0, i).Value = values(i)
                Next
        End Select
    End Sub

    ''' <summary>The values of the profile point at or last before the current date.</summary>
    Private Function ProfileValues(Profile As DatabaseProductionProfile) As Double()
        Dim i As Integer = 0
        Do While i < Profile.UpperBound AndAlso Profile.Dates(i + 1) <= ParentCalculation.CurrentDate
            i += 1
        Loop
        With Profile
            Select Case InputType
                Case InputTypes.OilRate : Return {.Oil(i)}
                Case InputTypes.TotalGasRate : Return {.TotalGas(i)}
                Case InputTypes.WaterRate : Return {.Water(i)}
                Case InputTypes.OilCumulative : Return {.Oil.Cumulative(i)}
                Case InputTypes.TotalGasCumulative : Return {.TotalGas.Cumulative(i)}
                Case InputTypes.WaterCumulative : Return {.Water.Cumulative(i)}
                Case InputTypes.ActiveWells : Return {.ActiveWells(i)}
                Case Else
                    ' Uptime over the step that starts here: operating days gained over calendar days.
                    Dim uptime As Double = 0
                    If i < .UpperBound AndAlso .Dates(i + 1) > .Dates(i) Then uptime = (.CumulativeOperatingDays(i + 1) - .CumulativeOperatingDays(i)) / (.Dates(i + 1) - .Dates(i)).TotalDays
                    Return {.Oil(i), .Condensate(i), .TotalGas(i), .ProdGas(i), .SolutionGas(i), .Water(i), .LiftGas(i), .InjectionGas(i), .InjectionWater(i), uptime, .ActiveWells(i)}
            End Select
        End With
    End Function
End Class
