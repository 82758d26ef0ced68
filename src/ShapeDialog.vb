''' <summary>
''' Shape picker for diagram items: the stock shapes and the FUTURE map shapes, each drawn filled
''' with ShapeColor. A click selects a shape, a double-click selects it and closes with OK.
''' </summary>
Public Class ShapeDialog

    ''' <summary>
    ''' Appended after the stock IDs; any that IsShapeIDValid rejects gets no swatch.
    ''' </summary>
    Private Shared ReadOnly s_FutureShapeIds As String() = {"ftrWell", "ftrManifold", "ftrSeparator", "ftrPlatform", "ftrCompressor"}
    Private m_SelectedShapeID As String = ""
    ''' <summary>
    ''' Read by each swatch's Paint handler, which fills every shape with it.
    ''' </summary>
    Private m_ShapeColor As Color = Color.LightSteelBlue

    ''' <summary>The fill colour of the drawn shapes.</summary>
    Public Property ShapeColor As Color
        Get
            Return m_ShapeColor
        End Get
        Set(value As Color)
            m_ShapeColor = value
            ' Passing True also invalidates the child swatches, so each repaints in the new
            ' colour.
            ShapesPanel.Invalidate(True)
        End Set
    End Property

    Public Property SelectedShapeID As String
        Get
            Return m_SelectedShapeID
        End Get
        Set(value As String)
            m_SelectedShapeID = value
            SelectedLabel.Text = value
            ' Repainting every swatch moves the focus rectangle to the newly selected one.
            ShapesPanel.Invalidate(True)
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        DiagramUtilities.CreateFutureShapes()
        For Each ShapeId As String In DataGridViewTextBoxBrowseColumn.ShapeIds().Concat(s_FutureShapeIds)
            If Not DiagramUtilities.IsShapeIDValid(ShapeId) Then Continue For
            ' The shape ID rides in Tag, where the click handlers and Swatch_Paint read it.
            Dim Swatch As New Panel With {.Size = New Size(44, 44), .Margin = New Padding(2), .Tag = ShapeId, .BackColor = Color.White}
            ToolTip1.SetToolTip(Swatch, ShapeId)
            AddHandler Swatch.Paint, AddressOf Swatch_Paint
            AddHandler Swatch.Click, Sub(s As Object, e As EventArgs) SelectedShapeID = CStr(CType(s, Panel).Tag)
            ' The selection is set before DialogResult closes the modal dialog, so callers see it
            ' after OK.
            AddHandler Swatch.DoubleClick, Sub(s As Object, e As EventArgs)
                                               SelectedShapeID = CStr(CType(s, Panel).Tag)
                                               Me.DialogResult = DialogResult.OK
                                           End Sub
            ShapesPanel.Controls.Add(Swatch)
        Next
    End Sub

    Private Sub Swatch_Paint(sender As Object, e As PaintEventArgs)
        Dim Swatch As Panel = CType(sender, Panel)
        Dim ShapeId As String = CStr(Swatch.Tag)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Inset by 6 pixels each side: a 44-by-44 swatch draws its shape in a 32-by-32 rectangle.
        Using Path As Drawing2D.GraphicsPath = MindFusion.Diagramming.Shape.FromId(ShapeId).CreatePath(New RectangleF(6, 6, Swatch.Width - 12, Swatch.Height - 12)),
              Fill As New SolidBrush(m_ShapeColor)
            e.Graphics.FillPath(Fill, Path)
            e.Graphics.DrawPath(Pens.Black, Path)
        End Using
        ' Matched ignoring case; the focus rectangle sits 1 pixel inside the edge, 42 by 42.
        If String.Equals(ShapeId, m_SelectedShapeID, StringComparison.OrdinalIgnoreCase) Then
            ControlPaint.DrawFocusRectangle(e.Graphics, New Rectangle(1, 1, Swatch.Width - 2, Swatch.Height - 2))
        End If
    End Sub

End Class
