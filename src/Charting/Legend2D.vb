Namespace Charting

    ''' <summary>
    ''' A two-dimensional legend: each row (a colour) and each column (a line image) stands for one
    ''' property of the curves, and each row-column cell has a check box for the curve that has both.
    ''' It shows a compact view (rows, then columns) until the mouse enters it; then it opens for
    ''' editing with the check box grid, and it closes again when the mouse leaves. Pointing at a row
    ''' or column label highlights it. Derived legends apply the cells to their chart in UpdateChart.
    ''' </summary>
    Public Class Legend2D
        Inherits UserControl

        ''' <summary>One cell of the grid: whether its curve is shown.</summary>
        Public Class LegendCell
            Friend ReadOnly Box As New CheckBox With {.AutoSize = True, .Checked = True, .Anchor = AnchorStyles.None}

            Public Property Visible As Boolean
                Get
                    Return Box.Checked
                End Get
                Set(value As Boolean)
                    Box.Checked = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' The cells the user switched off, by row and column label, so that a legend rebuilt for
        ''' other curves keeps them off.
        ''' </summary>
        Protected Class LegendSettings
            Private ReadOnly m_Owner As Legend2D
            Private ReadOnly m_HiddenCells As New HashSet(Of String)

            Friend Sub New(owner As Legend2D)
                m_Owner = owner
            End Sub

            Private Function Key(row As Integer, column As Integer) As String
                Return m_Owner.m_RowLabels(row - 1) & vbTab & m_Owner.m_ColumnLabels(column - 1)
            End Function

            ''' <summary>Records the current state of every cell.</summary>
            Public Sub UpdateSettings()
                For r = 1 To m_Owner.m_RowLabels.Count
                    For c = 1 To m_Owner.m_ColumnLabels.Count
                        If m_Owner(r, c).Visible Then m_HiddenCells.Remove(Key(r, c)) Else m_HiddenCells.Add(Key(r, c))
                    Next
                Next
            End Sub

            Friend Function IsVisible(row As Integer, column As Integer) As Boolean
                Return Not m_HiddenCells.Contains(Key(row, column))
            End Function
        End Class

        Protected m_IsInitialized As Boolean
        Protected ReadOnly m_LegendSettings As LegendSettings
        Public ReadOnly ViewPanel As New Panel With {.Location = New Point(0, 0)}
        Public ReadOnly EditPanel As New Panel With {.Location = New Point(0, 0), .AutoScroll = True, .Visible = False}
        Private ReadOnly m_Grid As New TableLayoutPanel With {.AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Location = New Point(2, 2)}
        Private ReadOnly m_Buttons As New FlowLayoutPanel With {.AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
        Private ReadOnly m_LeaveTimer As New Timer With {.Interval = 300}
        Private m_RowLabels As IList(Of String) = New List(Of String)
        Private m_ColumnLabels As IList(Of String) = New List(Of String)
        Private m_RowColors As IList(Of Color) = New List(Of Color)
        Private m_ColumnImages As IList(Of Image) = New List(Of Image)
        Private m_Cells(0, 0) As LegendCell
        Private m_Updating As Boolean
        Private m_Editing As Boolean
        Private m_FullSize As Boolean
        Private m_HighlightedRow As Integer
        Private m_HighlightedColumn As Integer

        ''' <summary>Width of the compact view; the labels are cut to fit it.</summary>
        Public Property PreferredViewWidth As Integer = 200

        Public Sub New()
            m_LegendSettings = New LegendSettings(Me)
            BorderStyle = BorderStyle.FixedSingle
            BackColor = Color.White
            AddButton("All on", Sub() SetAllCells(Function(cell) True))
            AddButton("All off", Sub() SetAllCells(Function(cell) False))
            AddButton("Toggle", Sub() SetAllCells(Function(cell) Not cell.Visible))
            AddButton("Wide/narrow", Sub()
                                         m_FullSize = Not m_FullSize
                                         ResizeForEditing(m_FullSize)
                                     End Sub)
            EditPanel.Controls.Add(m_Grid)
            EditPanel.Controls.Add(m_Buttons)
            Controls.Add(ViewPanel)
            Controls.Add(EditPanel)
            AddHandler ViewPanel.Paint, AddressOf ViewPanel_Paint
            AddHandler ViewPanel.MouseEnter, Sub() BeginEditing()
            AddHandler m_LeaveTimer.Tick, AddressOf LeaveTimer_Tick
        End Sub

        Private Sub AddButton(text As String, action As Action)
            Dim b As New Button With {.Text = text, .AutoSize = True, .FlatStyle = FlatStyle.System}
            AddHandler b.Click, Sub() action()
            m_Buttons.Controls.Add(b)
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As LegendCell
            Get
                Return m_Cells(row, column)
            End Get
        End Property

        ''' <summary>The row whose label the mouse is on (rows count from 1), or 0.</summary>
        Public ReadOnly Property HighlightedRow As Integer
            Get
                Return m_HighlightedRow
            End Get
        End Property

        ''' <summary>The column whose label the mouse is on (columns count from 1), or 0.</summary>
        Public ReadOnly Property HighlightedColumn As Integer
            Get
                Return m_HighlightedColumn
            End Get
        End Property

        Private ReadOnly Property LineHeight As Integer
            Get
                Return Font.Height + 4
            End Get
        End Property

        Public ReadOnly Property PreferredViewHeight As Integer
            Get
                Return (m_RowLabels.Count + m_ColumnLabels.Count) * LineHeight + 10
            End Get
        End Property

        Public ReadOnly Property PreferredEditWidth As Integer
            Get
                Return Math.Max(m_Grid.PreferredSize.Width, m_Buttons.PreferredSize.Width) + 8 + SystemInformation.VerticalScrollBarWidth
            End Get
        End Property

        Public ReadOnly Property PreferredEditHeight As Integer
            Get
                Return m_Grid.PreferredSize.Height + m_Buttons.PreferredSize.Height + 10
            End Get
        End Property

        ''' <summary>
        ''' Fills the legend: a row per row label in its colour, a column per column label with its
        ''' image, and a check box for each cell. Cells switched off before stay off.
        ''' </summary>
        Public Sub Initialize(rowLabels As IList(Of String), columnLabels As IList(Of String), rowColors As IList(Of Color), columnImages As IList(Of Image))
            m_Updating = True
            m_RowLabels = rowLabels
            m_ColumnLabels = columnLabels
            m_RowColors = rowColors
            m_ColumnImages = columnImages
            ReDim m_Cells(rowLabels.Count, columnLabels.Count)

            m_Grid.SuspendLayout()
            m_Grid.Controls.Clear()
            m_Grid.RowCount = rowLabels.Count + 1
            m_Grid.ColumnCount = columnLabels.Count + 1
            For c = 1 To columnLabels.Count
                Dim column = c
                Dim header = NewHeaderLabel(columnLabels(c - 1), Color.Black, ImageOf(c - 1))
                AddHandler header.MouseEnter, Sub() SetHighlight(0, column)
                m_Grid.Controls.Add(header, c, 0)
            Next
            For r = 1 To rowLabels.Count
                Dim row = r
                Dim header = NewHeaderLabel(rowLabels(r - 1), If(r - 1 < rowColors.Count, rowColors(r - 1), Color.Black), Nothing)
                AddHandler header.MouseEnter, Sub() SetHighlight(row, 0)
                m_Grid.Controls.Add(header, 0, r)
                For c = 1 To columnLabels.Count
                    Dim cell As New LegendCell()
                    cell.Visible = m_LegendSettings.IsVisible(r, c)
                    AddHandler cell.Box.Click, AddressOf Cell_Click
                    m_Cells(r, c) = cell
                    m_Grid.Controls.Add(cell.Box, c, r)
                Next
            Next
            m_Grid.ResumeLayout()
            m_Buttons.Location = New Point(2, m_Grid.PreferredSize.Height + 4)

            m_IsInitialized = True
            m_Updating = False
            Resize()
            RefreshViewPanel()
        End Sub

        Private Function ImageOf(index As Integer) As Image
            If index < m_ColumnImages.Count Then Return m_ColumnImages(index)
            Return Nothing
        End Function

        Private Function NewHeaderLabel(text As String, color As Color, image As Image) As Label
            Dim textSize = TextRenderer.MeasureText(text, Font)
            Dim header As New Label With {.Text = text, .ForeColor = color, .AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft,
                                          .Size = New Size(textSize.Width + 6, LineHeight)}
            If image IsNot Nothing Then
                ' The image is drawn left of the text, which the padding moves aside.
                header.Padding = New Padding(image.Width + 4, 0, 0, 0)
                header.Width += image.Width + 4
                AddHandler header.Paint, Sub(sender, e) e.Graphics.DrawImage(image, 2, (header.Height - image.Height) \ 2, image.Width, image.Height)
            End If
            AddHandler header.MouseLeave, Sub() SetHighlight(0, 0)
            Return header
        End Function

        Private Sub SetHighlight(row As Integer, column As Integer)
            m_HighlightedRow = row
            m_HighlightedColumn = column
            UpdateChart()
        End Sub

        Private Sub SetAllCells(newState As Func(Of LegendCell, Boolean))
            m_Updating = True
            For r = 1 To m_RowLabels.Count
                For c = 1 To m_ColumnLabels.Count
                    m_Cells(r, c).Visible = newState(m_Cells(r, c))
                Next
            Next
            m_Updating = False
            CellsChanged()
        End Sub

        ''' <summary>Only the user's clicks count; cells set from code leave the chart alone.</summary>
        Private Sub Cell_Click(sender As Object, e As EventArgs)
            If Not m_Updating Then CellsChanged()
        End Sub

        Private Sub CellsChanged()
            m_LegendSettings.UpdateSettings()
            UpdateChart()
            RefreshViewPanel()
        End Sub

        Public Sub RefreshViewPanel()
            ViewPanel.Invalidate()
        End Sub

        ''' <summary>The compact view: the rows with their colours, then the columns with their images.
        ''' A row or column with no curve shown is greyed.</summary>
        Private Sub ViewPanel_Paint(sender As Object, e As PaintEventArgs)
            Dim g = e.Graphics
            Dim y = 4
            Dim textWidth = Math.Max(ViewPanel.Width - 30, 10)
            Dim format As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            For r = 1 To m_RowLabels.Count
                Dim shown = Enumerable.Range(1, m_ColumnLabels.Count).Any(Function(c) m_Cells(r, c).Visible)
                Using b As New SolidBrush(If(r - 1 < m_RowColors.Count, m_RowColors(r - 1), Color.Black))
                    g.FillRectangle(b, 4, y + 3, 16, LineHeight - 8)
                End Using
                g.DrawString(m_RowLabels(r - 1), Font, If(shown, Brushes.Black, Brushes.Gray), New RectangleF(24, y, textWidth, LineHeight), format)
                y += LineHeight
            Next
            For c = 1 To m_ColumnLabels.Count
                Dim shown = Enumerable.Range(1, m_RowLabels.Count).Any(Function(r) m_Cells(r, c).Visible)
                Dim image = ImageOf(c - 1)
                If image IsNot Nothing Then g.DrawImage(image, 4, y + (LineHeight - image.Height) \ 2, Math.Min(image.Width, 16), image.Height)
                g.DrawString(m_ColumnLabels(c - 1), Font, If(shown, Brushes.Black, Brushes.Gray), New RectangleF(24, y, textWidth, LineHeight), format)
                y += LineHeight
            Next
            format.Dispose()
        End Sub

        Private Sub BeginEditing()
            If m_Editing OrElse Not m_IsInitialized Then Return
            m_Editing = True
            ViewPanel.Visible = False
            EditPanel.Visible = True
            BringToFront()
            ResizeForEditing(m_FullSize)
            m_LeaveTimer.Start()
        End Sub

        ''' <summary>Closes the editing view once the mouse is outside the legend.</summary>
        Private Sub LeaveTimer_Tick(sender As Object, e As EventArgs)
            If IsDisposed OrElse (ClientRectangle.Contains(PointToClient(Cursor.Position)) AndAlso Visible) OrElse MouseButtons <> MouseButtons.None Then Return
            m_LeaveTimer.Stop()
            m_Editing = False
            m_HighlightedRow = 0
            m_HighlightedColumn = 0
            EditPanel.Visible = False
            ViewPanel.Visible = True
            ResizeForViewing()
            UpdateChart()
            RefreshViewPanel()
        End Sub

        ''' <summary>Sizes the legend for its current view.</summary>
        Public Shadows Sub Resize()
            If m_Editing Then ResizeForEditing(m_FullSize) Else ResizeForViewing()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            ViewPanel.Width = ClientSize.Width
            EditPanel.Width = ClientSize.Width
        End Sub

        ''' <summary>Applies the cells and the highlight to the curves; the base has no chart.</summary>
        Protected Overridable Sub UpdateChart()
        End Sub

        Protected Overridable Sub ResizeForEditing(ByVal fullSize As Boolean)
            Size = New Size(PreferredEditWidth, PreferredEditHeight)
            EditPanel.Height = ClientSize.Height
        End Sub

        Protected Overridable Sub ResizeForViewing()
            Size = New Size(PreferredViewWidth, PreferredViewHeight)
            ViewPanel.Height = ClientSize.Height
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then m_LeaveTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
