''' <summary>
''' A text filter on the rows of an EvvezoDataGridView. Each kind of filter says what text a row
''' shows for it; the filter keeps the rows whose text is (or is not, contains, does not contain)
''' the filter text. A filter with no text is inactive and keeps every row.
''' </summary>
Public MustInherit Class FilterForDgv

    Public Enum TextFilterTypes
        tft_Is
        tft_IsNot
        tft_Contains
        tft_ContainsNot
    End Enum

    Private m_Text As String

    Public Property TextFilterType As TextFilterTypes = TextFilterTypes.tft_Is

    ''' <summary>The grid whose rows this filter acts on.</summary>
    Public ReadOnly Property Grid As EvvezoDataGridView

    Protected Sub New(grid As EvvezoDataGridView)
        Me.Grid = grid
        If grid IsNot Nothing Then grid.Filters.Add(Me)
    End Sub

    Public Sub SetText(text As String)
        m_Text = If(text, "")
    End Sub

    Public Sub ClearText()
        m_Text = Nothing
    End Sub

    Public ReadOnly Property IsActive As Boolean
        Get
            Return m_Text IsNot Nothing
        End Get
    End Property

    ''' <summary>The text this filter compares for the row.</summary>
    Protected MustOverride Function TextOfRow(row As DataGridViewRow) As String

    ''' <summary>True when the row is kept.</summary>
    Public Function Passes(row As DataGridViewRow) As Boolean
        If Not IsActive Then Return True
        Dim rowText As String = If(TextOfRow(row), "")
        Select Case TextFilterType
            Case TextFilterTypes.tft_Is
                Return String.Equals(rowText, m_Text, StringComparison.OrdinalIgnoreCase)
            Case TextFilterTypes.tft_IsNot
                Return Not String.Equals(rowText, m_Text, StringComparison.OrdinalIgnoreCase)
            Case TextFilterTypes.tft_Contains
                Return rowText.IndexOf(m_Text, StringComparison.OrdinalIgnoreCase) >= 0
            Case Else
                Return rowText.IndexOf(m_Text, StringComparison.OrdinalIgnoreCase) < 0
        End Select
    End Function

    ''' <summary>The column whose header shows that the filter is on.</summary>
    Protected MustOverride ReadOnly Property IndicatorColumn As DataGridViewColumn

    ''' <summary>Marks the indicator column's header (blue, with the filter as tooltip) while the filter is on.</summary>
    Friend Sub UpdateIndicator()
        Dim column = IndicatorColumn
        If column Is Nothing Then Exit Sub
        column.HeaderCell.Style.ForeColor = If(IsActive, Color.Blue, Color.Empty)
        column.HeaderCell.ToolTipText = If(IsActive, "Filter: " & ToString(), "")
    End Sub

    Public Overrides Function ToString() As String
        If Not IsActive Then Return ""
        Select Case TextFilterType
            Case TextFilterTypes.tft_Is : Return "= " & m_Text
            Case TextFilterTypes.tft_IsNot : Return "<> " & m_Text
            Case TextFilterTypes.tft_Contains : Return "contains " & m_Text
            Case Else : Return "does not contain " & m_Text
        End Select
    End Function

End Class
