Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles

Imports Syncfusion.Windows.Forms.Tools


''' <summary>
''' A named group of columns in a EvvezoDataGridView whose shared caption is painted across the top
''' part of the column header area. The constructor registers the group in the parent's
''' ColumnGroups.
''' </summary>
Public Class DataGridViewColumnGroup
    Private _parentDGV As EvvezoDataGridView
    Private _columns As New List(Of DataGridViewColumn)()
    Private _headerText As String
    Private _Name As String
    Private _fracHeaderHeight As Double = 0.5
    Private _columnIsNotSorted As Boolean

    Public Sub New(ByVal parentDGV As EvvezoDataGridView)
        _parentDGV = parentDGV
        With _parentDGV
            .DoubleBuffered(True)
            ' User reordering is turned off because the group paints one caption over its members,
            ' which only makes sense while they sit side by side.
            .AllowUserToOrderColumns = False
            ' Bottom-aligned column captions leave the top of each header free for the group
            ' caption.
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            ' AutoSize would fit the header height to the column captions alone. EnableResizing
            ' keeps a height set by code, so there is room for the group band.
            If .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize Then _
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
            .ColumnGroups.Add(Me)
        End With
    End Sub

    ''' <summary>
    ''' Values outside 0 to 1 are ignored and the previous fraction is kept.
    ''' </summary>
    Public Property FractionOfHeaderHeight() As Double
        Get
            Return _fracHeaderHeight
        End Get
        Set(ByVal Value As Double)
            ' Must lie between 0 and 1
            If Value >= 0.0 AndAlso Value <= 1.0 Then _fracHeaderHeight = Value
        End Set
    End Property

    ' Expose parent container property
    Public ReadOnly Property Parent() As EvvezoDataGridView
        Get
            Return _parentDGV
        End Get
    End Property
    ' Methods for adding/removing columns
    Public ReadOnly Property ColumnCount() As Integer
        Get
            Return _columns.Count
        End Get
    End Property

    Default Public ReadOnly Property ColumnItem(ByVal columnIndex As Integer) As DataGridViewColumn
        Get
            Return _columns(columnIndex)
        End Get
    End Property

    Public Sub AddColumn(ByVal ColumnToAdd As DataGridViewColumn)
        Me._columns.Add(ColumnToAdd)
        _columnIsNotSorted = True
        If ColumnToAdd.HeaderCell.HasStyle Then _
        ColumnToAdd.HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
    End Sub

    Public Sub RemoveColumn(ByVal ColumnToRemove As DataGridViewColumn)
        Me._columns.Remove(ColumnToRemove)
    End Sub

    Public Function ContainsColumn(ByVal columnToFind As DataGridViewColumn) As Boolean
        Return Me._columns.Contains(columnToFind)
    End Function

    ' NO need for .Frozen property
    ' NO need for .Resizable property, which means size can always change too
    Public Property HeaderText() As String
        Get
            Return _headerText
        End Get
        Set(ByVal Value As String)
            _headerText = Value
        End Set
    End Property


    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    ' Need a way to compute real width of columns in group, and widths actually displayed
    Public ReadOnly Property TotalWidth() As Integer
        Get
            Dim totalW As Integer = 0
            For Each col As DataGridViewColumn In _columns
                totalW += col.Width
            Next col
            Return totalW
        End Get
    End Property

    Public ReadOnly Property DisplayedWidth() As Integer
        Get
            Dim totalW As Integer = 0
            For Each col As DataGridViewColumn In _columns
                ' A partly scrolled column counts with its full width.
                ' GetGroupHeaderDisplayRectangle subtracts the hidden part of the first column.
                If col.Displayed Then totalW += col.Width
            Next col
            Return totalW
        End Get
    End Property

    ' Return index of first displayed column in group
    Public ReadOnly Property FirstDisplayedColumnIndex() As Integer
        Get
            ' Returns the grid column index, not the position within the group, or -1 when no
            ' member is on screen. The list is sorted by DisplayIndex first, so the first hit is
            ' the leftmost column.
            For i As Integer = 0 To Me.ColumnCount - 1
                If _columns(i).Displayed Then Return _columns(i).Index
            Next i
            Return -1
        End Get
    End Property

    Public Function GetGroupHeaderDisplayRectangle() As Rectangle

        ' Make sure that the group columns are in their displayed order.  If this
        ' isn't carried out, you cannot paint the header correctly
        ' Column 1 might have a displayid greater than column 2, however column 1
        ' might be on the left of column 2
        ' The list can't get out of sync unless the column header is dragged
        If _columnIsNotSorted Then
            Me._columns.Sort(Function(x, y) x.DisplayIndex.CompareTo(y.DisplayIndex))
        End If

        ' Returns the rectangle that will cover the first 
        ' displayed column(s) in the group.
        Dim cellDisplayRect As Rectangle
        ' Get the cell bounds for `firstDisplayedIndex`.
        Dim firstDisplayedIndex = Me.FirstDisplayedColumnIndex
        ' Example: the first displayed column is 100 wide with 60 visible, and DisplayedWidth is
        ' 250. Then unwantedWidth is 40 and the width is 250 - 40 - 2 = 208. With a header height
        ' of 40 and a fraction of 0.5, the height is CInt(20 - 2) = 18. The 1-pixel shift and the
        ' 2-pixel shrink keep the cell borders visible.
        If firstDisplayedIndex > -1 Then
            Dim unwantedWidth As Integer
            ' Specifying `true` for the last argument ensures the partially 
            ' visible column is included in the calculations.
            cellDisplayRect = Me.Parent.GetCellDisplayRectangle(firstDisplayedIndex, -1, True)
            unwantedWidth = Parent.Columns(firstDisplayedIndex).Width - cellDisplayRect.Width
            cellDisplayRect.X += 1
            cellDisplayRect.Y += 1
            cellDisplayRect.Width = Me.DisplayedWidth - unwantedWidth - 2
            cellDisplayRect.Height = CInt((Me._fracHeaderHeight * cellDisplayRect.Height) - 2)
            Return cellDisplayRect
        End If
        ' An empty Rectangle, which paintGroupHeader treats as "nothing to paint".
        Return Nothing
    End Function

    Public Sub paintGroupHeader(ByVal e As PaintEventArgs)
        Dim columnHeaderRect As Rectangle = Me.GetGroupHeaderDisplayRectangle()
        If Not columnHeaderRect.IsEmpty Then        'If GetGroupHeaderDisplayRectangle succeeds in recovering a group
            ' The themed path is used only when both the grid and the application allow visual
            ' styles. Otherwise the grid's default header colours and font are used.
            If (Me.Parent.EnableHeadersVisualStyles And Application.RenderWithVisualStyles) Then
                vsRenderer.DrawBackground(e.Graphics, columnHeaderRect)
                vsRenderer.DrawEdge(e.Graphics, columnHeaderRect, Edges.Bottom, EdgeStyle.Sunken, EdgeEffects.None)
                vsRenderer.DrawText(e.Graphics, columnHeaderRect, Me.HeaderText, False, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.ExpandTabs)
            Else
                ' Classic style column header.
                Using backBrush As New System.Drawing.SolidBrush(Parent.ColumnHeadersDefaultCellStyle.BackColor)
                    e.Graphics.FillRectangle(backBrush, columnHeaderRect)
                End Using
                ' Draw text.
                Using strFormat As StringFormat = New StringFormat, textBrush As New System.Drawing.SolidBrush(Me.Parent.ColumnHeadersDefaultCellStyle.ForeColor)
                    strFormat.Alignment = StringAlignment.Center
                    strFormat.LineAlignment = StringAlignment.Center
                    e.Graphics.DrawString(Me.HeaderText, Me.Parent.ColumnHeadersDefaultCellStyle.Font, textBrush, columnHeaderRect, strFormat)
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Created on first use and then reused for every later paint of this group.
    ''' </summary>
    Private _vsRenderer As VisualStyleRenderer

    ReadOnly Property vsRenderer() As VisualStyleRenderer
        Get
            If _vsRenderer Is Nothing Then _
            _vsRenderer = New VisualStyleRenderer(VisualStyleElement.Header.Item.Normal)
            Return Me._vsRenderer
        End Get
    End Property

End Class
