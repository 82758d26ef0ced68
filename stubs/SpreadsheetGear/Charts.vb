' Stand-in for SpreadsheetGear's charts, shapes and colour helper, which can't be had. Written for
' FUTURE from the calls its files make. A chart keeps its settings here and is drawn as an EPPlus
' 4.5.3.3 chart on its sheet each time the workbook is saved.
Imports OfficeOpenXml
Imports OfficeOpenXml.Drawing.Chart

Namespace SpreadsheetGear.Drawing
    Public NotInheritable Class Color
        Private Sub New()
        End Sub
        ''' <summary>Colours are handed on as System.Drawing colours.</summary>
        Public Shared Function GetSpreadsheetGearColor(color As System.Drawing.Color) As System.Drawing.Color
            ' Returns the colour unchanged, unlike SpreadsheetGear, which gives a
            ' SpreadsheetGear.Drawing.Color built from it.
            Return color
        End Function
    End Class
End Namespace

Namespace SpreadsheetGear.Shapes
    Public Class IShapes
        Inherits IListOf(Of IShape)
        Private ReadOnly m_Sheet As IWorksheet
        Friend Sub New(sheet As IWorksheet)
            m_Sheet = sheet
        End Sub
        ''' <summary>Adds a chart at the given position and size, in points.</summary>
        Public Function AddChart(left As Double, top As Double, width As Double, height As Double) As IShape
            Dim i As Integer = List.Count + 1
            Do While m_Sheet.Ws.Drawings(ShapeName(i)) IsNot Nothing OrElse List.Exists(Function(s) s.Name = ShapeName(i))
                i += 1
            Loop
            Dim shape As New IShape(ShapeName(i), left, top, width, height)
            shape.Chart = New Charts.IChart(m_Sheet)
            List.Add(shape)
            Return shape
        End Function
        Private Shared Function ShapeName(i As Integer) As String
            Return "Chart " & i
        End Function
        Friend Sub DrawCharts()
            For Each shape As IShape In List
                shape.Chart.Draw(m_Sheet.Ws, shape)
            Next
        End Sub
        Friend Sub Rebind()
            For Each shape As IShape In List
                shape.Chart.Drawn = Nothing
            Next
        End Sub
    End Class

    Public Class IShape
        Friend Sub New(name As String, left As Double, top As Double, width As Double, height As Double)
            Me.Name = name : Me.Left = left : Me.Top = top : Me.Width = width : Me.Height = height
        End Sub
        Public Property Name As String
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Chart As Charts.IChart
    End Class
End Namespace

Namespace SpreadsheetGear.Charts
    Public Enum ChartType
        Area
        AreaStacked
        ColumnClustered
        Line
        LineMarkers
        XYScatterLines
    End Enum
    Public Enum AxisType
        Category
        Value
    End Enum
    Public Enum RowCol
        Rows
        Columns
    End Enum
    Public Enum TimeUnit
        Days
        Months
        Years
    End Enum
    Public Enum MarkerStyle
        Automatic
        None
        Circle
        Square
        Triangle
    End Enum

    Public Class IColorFormat
        Public Property RGB As System.Drawing.Color = System.Drawing.Color.Empty
    End Class
    Public Class IFillFormat
        Public ReadOnly Property ForeColor As New IColorFormat
        Public ReadOnly Property BackColor As New IColorFormat
        ''' <summary>
        ''' Does nothing in this stub, unlike SpreadsheetGear, where it makes the fill solid; here a
        ''' chart or plot area is filled solid whenever its fore or back colour is set, at the time
        ''' the chart is drawn.
        ''' </summary>
        Public Sub Solid()
        End Sub
        Friend ReadOnly Property Color As System.Drawing.Color
            Get
                Return If(ForeColor.RGB.IsEmpty, BackColor.RGB, ForeColor.RGB)
            End Get
        End Property
    End Class
    Public Class ILineFormat
        Public Property Weight As Double
        Public ReadOnly Property ForeColor As New IColorFormat
    End Class
    Public Class IChartFormat
        Public ReadOnly Property Fill As New IFillFormat
        Public ReadOnly Property Line As New ILineFormat
    End Class
    Public Class IChartArea
        Public ReadOnly Property Format As New IChartFormat
    End Class
    Public Class IChartTitle
        Public Property Text As String = ""
        Public ReadOnly Property Font As New IFont
    End Class
    Public Class ITickLabels
        Public Property NumberFormat As String = "General"
        ''' <summary>
        ''' Kept but never used when the chart is drawn, so tick labels are not rotated in this
        ''' stub, unlike SpreadsheetGear.
        ''' </summary>
        Public Property Orientation As Integer
        Public ReadOnly Property Font As New IFont
    End Class
    Public Class IAxis
        Public Property HasMajorGridlines As Boolean
        Public Property HasTitle As Boolean
        Public ReadOnly Property AxisTitle As New IChartTitle
        Public ReadOnly Property TickLabels As New ITickLabels
        Public Property BaseUnit As TimeUnit = TimeUnit.Days
        Public Property TickLabelSpacing As Integer = 1

        Friend Sub Draw(axis As ExcelChartAxis)
            If axis Is Nothing Then Exit Sub
            If HasTitle AndAlso AxisTitle.Text <> "" Then
                axis.Title.Text = AxisTitle.Text
                IChart.DrawFont(axis.Title.Font, AxisTitle.Font)
            End If
            If TickLabels.NumberFormat <> "General" Then axis.Format = TickLabels.NumberFormat
            ' Of the tick label font only Bold reaches the drawn axis in this stub; name, size,
            ' italic and colour set on it are ignored, unlike SpreadsheetGear.
            axis.Font.Bold = TickLabels.Font.Bold
            If HasMajorGridlines Then axis.MajorGridlines.Fill.Color = System.Drawing.Color.Silver
            If TickLabelSpacing > 1 AndAlso BaseUnit = TimeUnit.Months Then
                axis.MajorUnit = TickLabelSpacing
                axis.MajorTimeUnit = eTimeUnit.Months
            End If
        End Sub
    End Class

    Public Class ISeries
        Public Property Name As String = ""
        ''' <summary>An IRange (or its address) holding the x values / the values.</summary>
        Public Property XValues As Object
        Public Property Values As Object
        Public ReadOnly Property Format As New IChartFormat
        ''' <summary>
        ''' Only None changes the drawn chart in this stub; Circle, Square and Triangle leave the
        ''' default markers, unlike SpreadsheetGear, which draws the chosen shape.
        ''' </summary>
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.Automatic
    End Class

    Public Class ISeriesCollection
        Inherits IListOf(Of ISeries)
        Public Function Add() As ISeries
            Dim series As New ISeries
            series.Name = "Series" & (List.Count + 1)
            List.Add(series)
            Return series
        End Function
    End Class

    Public Class IChart
        Private ReadOnly m_Sheet As IWorksheet
        Private ReadOnly m_Axes As New Dictionary(Of AxisType, IAxis)
        Friend Drawn As ExcelChart

        Friend Sub New(sheet As IWorksheet)
            m_Sheet = sheet
            m_Axes(AxisType.Category) = New IAxis
            m_Axes(AxisType.Value) = New IAxis
        End Sub
        Public ReadOnly Property Sheet As ISheet
            Get
                Return m_Sheet
            End Get
        End Property
        Public ReadOnly Property PageSetup As IPageSetup
            Get
                Return m_Sheet.PageSetup
            End Get
        End Property
        Public Property ChartType As ChartType = ChartType.ColumnClustered
        Public Property HasTitle As Boolean
        Public ReadOnly Property ChartTitle As New IChartTitle
        Public ReadOnly Property ChartArea As New IChartArea
        Public ReadOnly Property PlotArea As New IChartArea
        Public ReadOnly Property SeriesCollection As New ISeriesCollection
        Public ReadOnly Property Axes(type As AxisType) As IAxis
            Get
                Return m_Axes(type)
            End Get
        End Property

        ''' <summary>
        ''' Replaces the series by those of the range: with Columns one series a column (the first
        ''' column gives the x values when there are several), with Rows one a row. Columns or rows
        ''' holding nothing give no series.
        ''' </summary>
        Public Sub SetSourceData(source As IRange, plotBy As RowCol)
            SeriesCollection.List.Clear()
            Dim count As Integer = If(plotBy = RowCol.Columns, source.ColumnCount, source.RowCount)
            Dim length As Integer = If(plotBy = RowCol.Columns, source.RowCount, source.ColumnCount)
            Dim first As Integer = If(count > 1, 1, 0)
            Dim xValues As IRange = Nothing
            If count > 1 Then xValues = If(plotBy = RowCol.Columns, source(0, 0, length - 1, 0), source(0, 0, 0, length - 1))
            For i As Integer = first To count - 1
                Dim values As IRange = If(plotBy = RowCol.Columns, source(0, i, length - 1, i), source(i, 0, i, length - 1))
                Dim anything As Boolean = False
                For j As Integer = 0 To length - 1
                    If If(plotBy = RowCol.Columns, values(j, 0), values(0, j)).ValueType <> ValueType.Empty Then anything = True : Exit For
                Next
                If anything Then
                    Dim series As ISeries = SeriesCollection.Add()
                    series.Values = values
                    series.XValues = xValues
                End If
            Next
        End Sub

        Private Shared Function EPPlusType(type As ChartType) As eChartType
            Select Case type
                Case ChartType.Area : Return eChartType.Area
                Case ChartType.AreaStacked : Return eChartType.AreaStacked
                Case ChartType.Line : Return eChartType.Line
                Case ChartType.LineMarkers : Return eChartType.LineMarkers
                Case ChartType.XYScatterLines : Return eChartType.XYScatterLines
                Case Else : Return eChartType.ColumnClustered
            End Select
        End Function
        Private Shared Function AddressOf_(range As Object) As String
            If TypeOf range Is IRange Then Return DirectCast(range, IRange).FullAddress
            Return Convert.ToString(range)
        End Function
        Friend Shared Sub DrawFont(target As OfficeOpenXml.Style.ExcelTextFont, font As IFont)
            target.LatinFont = font.m_Name
            target.Size = CSng(font.m_Size)
            target.Bold = font.m_Bold
            target.Italic = font.m_Italic
            target.Color = font.m_Color
        End Sub

        ''' <summary>Draws (or draws again) this chart as an EPPlus chart on its sheet.</summary>
        Friend Sub Draw(ws As ExcelWorksheet, shape as Shapes.IShape)
            If Drawn IsNot Nothing Then ws.Drawings.Remove(Drawn)
            Drawn = Nothing
            If ws.Drawings(shape.Name) IsNot Nothing Then ws.Drawings.Remove(shape.Name)
            Dim chart As ExcelChart = ws.Drawings.AddChart(shape.Name, EPPlusType(ChartType))
            Drawn = chart
            ' Points to pixels at 96 dpi.
            chart.SetPosition(CInt(shape.Top * 4 / 3), CInt(shape.Left * 4 / 3))
            chart.SetSize(CInt(shape.Width * 4 / 3), CInt(shape.Height * 4 / 3))
            For Each s As ISeries In SeriesCollection
                If s.Values Is Nothing Then Continue For
                Dim serie As ExcelChartSerie = chart.Series.Add(AddressOf_(s.Values), If(s.XValues Is Nothing, Nothing, AddressOf_(s.XValues)))
                serie.Header = s.Name
                Dim line As ExcelLineChartSerie = TryCast(serie, ExcelLineChartSerie)
                If line IsNot Nothing Then
                    If Not s.Format.Line.ForeColor.RGB.IsEmpty Then line.LineColor = s.Format.Line.ForeColor.RGB
                    If s.Format.Line.Weight > 0 Then line.LineWidth = CInt(Math.Max(1, s.Format.Line.Weight))
                    If s.MarkerStyle = MarkerStyle.None Then line.Marker = eMarkerStyle.None
                End If
            Next
            If HasTitle AndAlso ChartTitle.Text <> "" Then
                chart.Title.Text = ChartTitle.Text
                DrawFont(chart.Title.Font, ChartTitle.Font)
            End If
            If Not ChartArea.Format.Fill.Color.IsEmpty Then
                chart.Fill.Style = Global.eFillStyle.SolidFill
                chart.Fill.Color = ChartArea.Format.Fill.Color
            End If
            If Not PlotArea.Format.Fill.Color.IsEmpty Then
                chart.PlotArea.Fill.Style = Global.eFillStyle.SolidFill
                chart.PlotArea.Fill.Color = PlotArea.Format.Fill.Color
            End If
            m_Axes(AxisType.Category).Draw(chart.XAxis)
            m_Axes(AxisType.Value).Draw(chart.YAxis)
        End Sub
    End Class
End Namespace
