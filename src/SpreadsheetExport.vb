''' <summary>
''' Writes a profile of one entity of a forecast into a workbook file when the forecast run ends,
''' one date of DateRange after another in successive rows or columns from ExcelRange. The run
''' groups the exports to the same file and dates under one SpreadsheetCalculation.
''' </summary>
Public Class SpreadsheetExport
    Inherits SpreadsheetInputOrExport

    Private m_ParentForecast As ForecastDefinition
    Private m_Enabled As Boolean = True
    Private m_SpreadsheetAddress As String = ""
    Private m_DateRange As String = ""

    Public Sub New()
    End Sub
    Public Sub New(Parent_Forecast As ForecastDefinition, ExportName As String)
        MyBase.New(Parent_Forecast.ParentModel, ExportName)
        m_ParentForecast = Parent_Forecast
    End Sub
    ''' <summary>The copy a forecast run makes of an export of its forecast.</summary>
    Public Sub New(Parent_Run As Model, ExportName As String)
        MyBase.New(Parent_Run, ExportName)
    End Sub
    Friend Overrides ReadOnly Property CollectionOfParentModel As System.Collections.IList
        Get
            Return ParentModel.SpreadsheetExports
        End Get
    End Property
    ''' <summary>Exports join a calculation only in a forecast run, which adds them itself.</summary>
    Protected Overrides Sub AddMeToCollectionOfParentCalculation()
    End Sub
    Protected Overrides Sub Delete_EntitySpecific()
        If m_ParentCalculation IsNot Nothing Then
            m_ParentCalculation.SpreadsheetInputOrExports.Remove(Me)
            m_ParentCalculation = Nothing
        End If
        m_ParentForecast = Nothing
    End Sub

    Public Property Enabled As Boolean
        Get
            Return m_Enabled
        End Get
        Set(value As Boolean)
            m_Enabled = value
        End Set
    End Property
    Public Property ParentForecast As ForecastDefinition
        Get
            Return m_ParentForecast
        End Get
        Set(value As ForecastDefinition)
            m_ParentForecast = value
        End Set
    End Property
    Public Property ParentForecastName As String
        Get
            If m_ParentForecast Is Nothing Then Return ""
            Return m_ParentForecast.Name
        End Get
        Set(value As String)
            m_ParentForecast = ParentModel.ForecastFoundFromName(value)
        End Set
    End Property
    ''' <summary>Full path of the workbook file written to.</summary>
    Public Property SpreadsheetAddress As String
        Get
            Return m_SpreadsheetAddress
        End Get
        Set(value As String)
            m_SpreadsheetAddress = value
        End Set
    End Property
    ''' <summary>Address of the cells holding the dates to write for.</summary>
    Public Property DateRange As String
        Get
            Return m_DateRange
        End Get
        Set(value As String)
            m_DateRange = value
        End Set
    End Property
End Class
